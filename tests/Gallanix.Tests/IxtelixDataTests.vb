Imports System.ComponentModel
Imports Gallanix.Dal
Imports Ixtelix.Core
Imports Ixtelix.Data
Imports Ixtelix.Data.Core
Imports Xunit

' Rows and tables of the program's schema (GallanixDBShema.dbdf), mapped the way the entity
' classes map them, with only the members these tests use.
Public MustInherit Class TRow
    Inherits DataRowObject
    ''' <summary>
    ''' Guid primary key read from the "Key" column; the tests find rows again through it.
    ''' </summary>
    <EntityMemberMetadata(FieldName:="Key", IsPrimaryKey:=True)>
    Public ReadOnly Property Key As Guid
        Get
            Return GetRowValue(Of Guid)("Key")
        End Get
    End Property
    ''' <summary>
    ''' Public wrapper over GetRowValue, so the tests can read any column by name without a property
    ''' for it.
    ''' </summary>
    Public Function Value(Of T)(field As String) As T
        Return GetRowValue(Of T)(field)
    End Function
    ''' <summary>
    ''' rel names the related object that depends on the field; the relation test shows that the
    ''' cached object is replaced only when this name is passed.
    ''' </summary>
    Public Sub SetValue(Of T)(field As String, value As T, Optional rel As String = Nothing)
        SetRowValue(field, value, rel)
    End Sub
    ''' <summary>
    ''' The base row always validates and has no reference data to save or delete, so none of these
    ''' steps stops a save.
    ''' </summary>
    Protected Overrides Function Validating() As Boolean
        Return True
    End Function
    Protected Overrides Function SaveReferenceData() As Boolean
        Return True
    End Function
    Protected Overrides Function DeleteReferenceData() As Boolean
        Return True
    End Function
End Class

<EntityClassMetadata(TableName:="tblCompanies", DataTableName:="Companies", FilteringOnServer:=True)>
Public Class TCompany
    Inherits TRow
    <EntityMemberMetadata(FieldName:="CompanyNr", IsUnique:=True)>
    Public ReadOnly Property CompanyNr As Integer
        Get
            Return GetRowValue(Of Integer)("CompanyNr")
        End Get
    End Property
    Protected Overrides Function Validating() As Boolean
        ' A blank CompanyName1 fails validation with a column error on that field;
        ' FailedValidation_StopsTheSaveWithItsColumnError reads this message back.
        If String.IsNullOrWhiteSpace(Value(Of String)("CompanyName1")) Then
            SetColumnError("Der Mandantenname fehlt.", "CompanyName1")
            Return False
        End If
        Return True
    End Function
    Public ReadOnly Property FinYears As TTable(Of TFinYear)
        Get
            ' Created on the first read, filtered by this company's number (4714 gives
            ' "[CompanyNr] = 4714"), and stored as the related object "FinYears". Later reads
            ' return the same list, so rows added to it are saved with the company.
            If GetRelObject(Of TTable(Of TFinYear))() Is Nothing Then SetRelObject("FinYears", New TTable(Of TFinYear)("[CompanyNr] = " & CompanyNr))
            Return GetRelObject(Of TTable(Of TFinYear))()
        End Get
    End Property
End Class

<EntityClassMetadata(TableName:="tblFinYears", DataTableName:="FinYears", FilteringOnServer:=True)>
Public Class TFinYear
    Inherits TRow
    <EntityMemberMetadata(FieldName:="FinYearNr", IsUnique:=True)>
    Public ReadOnly Property FinYearNr As Integer
    <EntityMemberMetadata(FieldName:="CompanyNr", IsUnique:=True)>
    Public ReadOnly Property CompanyNr As Integer
    Protected Overrides Function Validating() As Boolean
        ' A new year has FinYearNr 0 and fails; this is what makes the company's first save in
        ' Save_StoresTheChildListsOfTheRowInItsTransaction fail.
        If Value(Of Integer)("FinYearNr") > 0 Then Return True
        SetColumnError("Das Geschäftsjahr fehlt.", "FinYearNr")
        Return False
    End Function
End Class

<EntityClassMetadata(TableName:="tblUnits", DataTableName:="Units", FilteringOnServer:=True)>
Public Class TUnit
    Inherits TRow
End Class

' A row whose constructor gives a new row its first values (as 065's Todo).
<EntityClassMetadata(TableName:="tblUnits", DataTableName:="Units", FilteringOnServer:=True)>
Public Class TNamedUnit
    Inherits TRow
    ''' <summary>
    ''' The default is set on every instance; the constructor test expects it on a new row, but not
    ''' as a change on a row loaded from the database.
    ''' </summary>
    Public Sub New()
        SetValue("NameD", "Neu")
    End Sub
End Class

<EntityClassMetadata(TableName:="tblParts", DataTableName:="Parts", FilteringOnServer:=True)>
Public Class TPart
    Inherits TRow
    Public Units As TTable(Of TUnit)
    <EntityMemberMetadata(FieldName:="Active")>
    Public ReadOnly Property Active As Boolean
        Get
            Return GetRowValue(Of Boolean)("Active")
        End Get
    End Property
    Public ReadOnly Property SalesUnit As TUnit
        Get
            ' On the first read, looks up the unit in Units whose Key equals SalesUnitKey, then
            ' caches it as "SalesUnit". Later reads return the cached unit until ResetRelObjects
            ' runs or SetValue names this relation. Units must be set before the first read.
            If GetRelObject(Of TUnit)() Is Nothing Then SetRelObject("SalesUnit", Units.FindItem("Key", Value(Of Guid?)("SalesUnitKey")))
            Return GetRelObject(Of TUnit)()
        End Get
    End Property
End Class

' A table with the company and year columns that the data set stamps and filters by.
<EntityClassMetadata(TableName:="tblDataStampTest", DataTableName:="DataStampTest", FilteringOnServer:=True)>
Public Class TStamped
    Inherits TRow
End Class

Public Class TTable(Of T As {New, DataRowObject})
    Inherits Table(Of T)
    ''' <summary>
    ''' Loads with an optional server filter and sort; "1 = 0" matches no row and gives an empty
    ''' table to add to.
    ''' </summary>
    Public Sub New(Optional filter As String = Nothing, Optional sort As String = Nothing)
        MyBase.New(filter, sort)
    End Sub
    ''' <summary>
    ''' Creates the table without its rows; Select loads them later.
    ''' </summary>
    Public Sub New(noLoadData As Boolean)
        MyBase.New(noLoadData)
    End Sub
    ''' <summary>
    ''' Builds a list over another table's rows through getList; the middle base argument is passed
    ''' as Nothing.
    ''' </summary>
    Public Sub New(getList As Func(Of IEnumerable(Of T)), sourceList As TTable(Of T))
        MyBase.New(getList, Nothing, sourceList)
    End Sub
End Class

' A row of a screen that is no table row (as 028's ContainerTrackingItem).
Public Class TEditable
    Inherits EditableObject
    Public Property Nbr As Integer
        Get
            ' The value is kept in the object's data under "Nbr"; the editable test shows that
            ' CancelEdit brings back the value of the last EndEdit.
            Return GetData(Of Integer)("Nbr")
        End Get
        Set(value As Integer)
            SetData("Nbr", value)
        End Set
    End Property
    Protected Overrides Function Validating() As Boolean
        If Nbr > 0 Then Return True
        ' The error is registered under the property's name, which the test reads through
        ' IDataErrorInfo.
        SetColumnError("Anzahl fehlt.", NameOf(Nbr))
        Return False
    End Function
End Class

Public Class TManager
    Inherits BaseManager(Of GallanixDataSet)
    Public Sub New()
        ' Bound to the shared data set instance, so SetConnection changes the connection that
        ' every table here uses.
        MyBase.New(GallanixDataSet.GetInstance)
    End Sub
End Class

Public Class IxtelixDataTests

    ''' <summary>
    ''' The same data set instance in every test, so its connection, company and year persist from
    ''' one test to the next.
    ''' </summary>
    Private ReadOnly DS As GallanixDataSet = GallanixDataSet.GetInstance
    ''' <summary>
    ''' xUnit creates a new instance for each test; this shared flag keeps the tables from being
    ''' rebuilt before every test.
    ''' </summary>
    Private Shared tablesCreated As Boolean

    Public Sub New()
        If Not tablesCreated Then
            TestDb.CreateTables("tblCompanies", "tblFinYears", "tblUnits", "tblParts")
            TestDb.Execute("DROP TABLE IF EXISTS [tblDataStampTest]")
            ' Has the company and year columns that the data set stamps on save and filters by on
            ' load.
            TestDb.Execute("CREATE TABLE [tblDataStampTest] ([Key] CHAR(36) NOT NULL PRIMARY KEY, [Name] NVARCHAR(20), [CompanyNr] INT, [FinYearNr] INT)")
            tablesCreated = True
        End If
        ' Connects only when the shared instance is not already on the test database.
        If DS.ConnectionString <> TestDb.ConnStr Then Assert.True(New TManager().SetConnection(ProviderName.Odbc, TestDb.ConnStr, Nothing))
        ' Every test starts with company number 0, the value that the stamping test restores.
        DS.CompanyNr = 0
    End Sub

    Private Function NewUnit(code As String) As TUnit
        ' The "1 = 0" table starts empty; the new unit is saved at once so that other tables can
        ' load it.
        Dim unit As TUnit = New TTable(Of TUnit)("1 = 0").AddNew()
        unit.SetValue("UCode", code)
        Assert.True(unit.Save())
        Return unit
    End Function

    Private Function Count(sql As String) As Integer
        Return CInt(DS.ExecuteScalar(sql, 30))
    End Function

    <Fact>
    Public Sub Table_LoadsWithServerFilterAndSort()
        ' Removes F-units left by earlier runs, so the loaded rows are exactly the ones added
        ' here; XF does not match 'F%'.
        DS.ExecuteNonQuery("DELETE FROM [tblUnits] WHERE [UCode] LIKE 'F%'", 30)
        For Each code In {"FA", "FC", "FB", "XF"}
            NewUnit(code)
        Next

        Dim units As New TTable(Of TUnit)("[UCode] LIKE 'F%'", "UCode DESC")

        ' XF is kept out by the server filter, and "UCode DESC" puts FC, FB, FA in that order.
        Assert.Equal({"FC", "FB", "FA"}, units.Select(Function(u) u.Value(Of String)("UCode")).ToArray())
        units.Filter = "[UCode] = 'FB'"
        Assert.Equal("FB", Assert.Single(units).Value(Of String)("UCode"))
        Dim fb As TUnit = units.Single()
        ' Find by key returns the same instance that the table holds, and Nothing for a key it
        ' does not hold.
        Assert.Same(fb, CType(units, IDataTableObject).Find(fb.Key))
        Assert.Null(CType(units, IDataTableObject).Find(Guid.NewGuid()))
        ' A filter set later stays within the table's own filter (028 filters a tour address's containers).
        units.Filter = ""
        ' Emptying the later filter brings back only the three F-units, because the server filter
        ' still applies.
        Assert.Equal(3, units.Count)
    End Sub

    <Fact>
    Public Sub Row_IsAddedChangedSavedAndReadBackWithItsTypes()
        Dim parts As New TTable(Of TPart)("1 = 0")
        Dim part As TPart = parts.AddNew()
        part.SetValue("PartNr", "P-1")
        part.SetValue("EndPriceIncl", 1234.5678D)
        part.SetValue("ActiveFrom", New Date(2024, 3, 5, 10, 20, 30))
        part.SetValue("Active", True)
        ' Binary data can be written before the row is first saved; it is stored with the table
        ' save.
        Assert.True(part.WriteBinaryData("Picture", {1, 2, 3}))
        Assert.True(part.IsNew)
        Assert.True(parts.Save())
        Assert.False(part.HasChanges)
        part.SetValue("PartNr", "P-2")
        Assert.True(part.Save())

        ' Read back through a fresh table, so the values come from the database and not from the
        ' instance that saved them.
        Dim read As TPart = New TTable(Of TPart)("[PartNr] = 'P-2'").FindItem("Key", part.Key)

        Assert.NotEqual(Guid.Empty, read.Key)
        ' The decimal with four places is expected back exactly, the date to the second.
        Assert.Equal(1234.5678D, read.Value(Of Decimal)("EndPriceIncl"))
        Assert.Equal(New Date(2024, 3, 5, 10, 20, 30), read.Value(Of Date)("ActiveFrom"))
        Assert.True(read.Value(Of Boolean)("Active"))
        Assert.Equal(New Byte() {1, 2, 3}, read.ReadBinaryData("Picture"))
        ' A key that was never set reads as Nothing.
        Assert.Null(read.Value(Of Guid?)("SalesUnitKey"))
    End Sub

    <Fact>
    Public Sub NewRow_StoresAFlagNeverSetAsFalse()
        Dim part As TPart = New TTable(Of TPart)("1 = 0").AddNew()
        Assert.True(part.IsEmptyRow)
        part.SetValue("PartNr", "FLAG-0")
        Assert.True(part.Save())

        ' Active was never set, yet the row is expected with [Active] = 0, not NULL.
        Assert.Equal(part.Key, Assert.Single(New TTable(Of TPart)("[PartNr] = 'FLAG-0' AND [Active] = 0")).Key)
    End Sub

    <Fact>
    Public Sub ConstructorValues_GoIntoANewRowButNotOverALoadedOne()
        Dim unit As TNamedUnit = New TTable(Of TNamedUnit)("1 = 0").AddNew()
        Assert.Equal("Neu", unit.Value(Of String)("NameD"))
        unit.SetValue("UCode", "CTOR")
        unit.SetValue("NameD", "Alt")
        Assert.True(unit.Save())

        ' A loaded row shows its stored "Alt" and no changes, although the constructor set "Neu"
        ' on that instance too.
        Dim read As TNamedUnit = New TTable(Of TNamedUnit)("[UCode] = 'CTOR'").Single()
        Assert.Equal("Alt", read.Value(Of String)("NameD"))
        Assert.False(read.HasChanges)
    End Sub

    <Fact>
    Public Sub ListOfOtherRows_HoldsEachRowOnceWhenItsSourceLoadsOnItsFirstRead()
        DS.ExecuteNonQuery("DELETE FROM [tblUnits] WHERE [UCode] LIKE 'G%'", 30)
        NewUnit("GA")
        NewUnit("GB")
        Dim units As New TTable(Of TUnit)("[UCode] LIKE 'G%'")
        ' The list holds the units of units except GB; units is given as its source table.
        Dim list As New TTable(Of TUnit)(Function() units.Where(Function(u) u.Value(Of String)("UCode") <> "GB"), units)

        ' At this read only GA passes the function.
        Assert.Equal("GA", Assert.Single(list).Value(Of String)("UCode"))
        NewUnit("GC")
        units.Requery()
        ' After GC is saved and the source requeried, the list holds GA and GC, each once.
        Assert.Equal(2, list.Count)
    End Sub

    <Fact>
    Public Sub Select_LoadsATableCreatedWithoutItsRowsByFilterAndSort()
        DS.ExecuteNonQuery("DELETE FROM [tblUnits] WHERE [UCode] LIKE 'S%'", 30)
        For Each code In {"SA", "SC", "SB", "XS"}
            NewUnit(code)
        Next
        ' True creates the table without loading anything.
        Dim units As New TTable(Of TUnit)(True)
        Assert.Empty(units)

        units.Select("[UCode] LIKE 'S%'", "UCode DESC")

        Assert.Equal({"SC", "SB", "SA"}, units.Select(Function(u) u.Value(Of String)("UCode")).ToArray())
    End Sub

    <Fact>
    Public Sub BinaryData_OfAStoredRowIsWrittenAndReadAtOnce()
        Dim part As TPart = New TTable(Of TPart)("1 = 0").AddNew()
        part.SetValue("PartNr", "BIN-1")
        Assert.True(part.Save())

        ' On a stored row the write goes to the database at once: the row shows no changes, and a
        ' second instance reads the bytes.
        Assert.True(part.WriteBinaryData("Picture", {7, 8, 9}))

        Assert.False(part.HasChanges)
        Dim other As TPart = New TTable(Of TPart)("[PartNr] = 'BIN-1'").Single()
        Assert.Equal(New Byte() {7, 8, 9}, other.ReadBinaryData("Picture"))
        ' Writing Nothing clears the data; the first instance then reads Nothing, so a read sees a
        ' write made through another row object.
        Assert.True(other.WriteBinaryData("Picture", Nothing))
        Assert.Null(part.ReadBinaryData("Picture"))
    End Sub

    <Fact>
    Public Sub Save_StoresTheChildListsOfTheRowInItsTransaction()
        ' Removes years that earlier runs left for company 4714.
        DS.ExecuteNonQuery("DELETE FROM [tblFinYears] WHERE [CompanyNr] = 4714", 30)
        Dim company As TCompany = New TTable(Of TCompany)("1 = 0").AddNew()
        company.SetValue("CompanyNr", 4714)
        company.SetValue("CompanyName1", "Kinder")
        ' The year is added through company.FinYears, the list that company.Save stores with the
        ' company.
        Dim year As TFinYear = company.FinYears.AddNew()
        year.SetValue("CompanyNr", 4714)
        Try
            ' The year has no FinYearNr yet, so the save fails, and not even the company row is
            ' expected to be written.
            Assert.False(company.Save())
            Assert.Equal(0, Count("SELECT COUNT(*) FROM [tblCompanies] WHERE [CompanyNr] = 4714"))
            year.SetValue("FinYearNr", 1)
            Assert.True(company.Save())
            Assert.Equal(1, Count("SELECT COUNT(*) FROM [tblFinYears] WHERE [CompanyNr] = 4714"))

            ' The row itself unchanged: what was added to its list is saved.
            Dim second As TFinYear = company.FinYears.AddNew()
            second.SetValue("CompanyNr", 4714)
            second.SetValue("FinYearNr", 2)
            ' The company itself has no changes, yet its save still stores the second year of its
            ' list.
            Assert.False(company.HasChanges)
            Assert.True(company.Save())
            Assert.False(company.FinYears.HasChanges)
            Assert.Equal(2, Count("SELECT COUNT(*) FROM [tblFinYears] WHERE [CompanyNr] = 4714"))
        Finally
            ' Years are deleted before their company.
            DS.ExecuteNonQuery("DELETE FROM [tblFinYears] WHERE [CompanyNr] = 4714", 30)
            DS.ExecuteNonQuery("DELETE FROM [tblCompanies] WHERE [CompanyNr] = 4714", 30)
        End Try
    End Sub

    <Fact>
    Public Sub EditableObject_CancelsToItsLastEndEditAndReportsItsCheck()
        Dim item As New TEditable()
        ' Nbr is still 0, so EndEdit reports exactly one error, on Nbr.
        item.EndEdit()
        Assert.Equal("Nbr", Assert.Single(item.ErrorMsgs).Value.PropertyDescriptor.Name)
        Assert.Equal("Anzahl fehlt.", CType(item, IDataErrorInfo)("Nbr"))

        item.BeginEdit()
        item.Nbr = 5
        item.EndEdit()
        Assert.False(item.HasErrors)
        item.BeginEdit()
        item.Nbr = 9
        ' 5 was committed by EndEdit; 9 is undone by CancelEdit, leaving 5.
        item.CancelEdit()

        Assert.Equal(5, item.Nbr)
    End Sub

    <Fact>
    Public Sub Cancel_RestoresTheOldValuesAndDropsANewRow()
        Dim unit As TUnit = NewUnit("CANCEL")
        Dim units As New TTable(Of TUnit)("[Key] = '" & unit.Key.ToString() & "'")
        Dim loaded As TUnit = units.Single()
        Dim events As New List(Of String)
        ' The handlers record the order in which the cancel events fire.
        AddHandler loaded.BeforeCancelling, Sub(s, e) events.Add("before")
        AddHandler loaded.AfterCancelling, Sub(s, e) events.Add("after")

        loaded.SetValue("UCode", "CHANGED")
        loaded.SetValue("NameD", "Neu")
        Assert.True(units.HasChanges)
        ' Cancel brings back the stored values: UCode "CANCEL" and the empty NameD that NewUnit
        ' left.
        Assert.True(loaded.Cancel())

        Assert.Equal("CANCEL", loaded.Value(Of String)("UCode"))
        Assert.Equal("", loaded.Value(Of String)("NameD"))
        Assert.False(units.HasChanges)
        Assert.Equal({"before", "after"}, events)
        units.AddNew()
        Assert.Equal(2, units.Count)
        ' Cancelling the table drops the row added to it, taking the count from 2 back to 1.
        Assert.True(units.Cancel())
        Assert.Equal(1, units.Count)
    End Sub

    <Fact>
    Public Sub Transaction_RollsBackAllItsSaves()
        ' Both the NewUnit save and the table save below run inside this transaction.
        DS.BeginTransaction()
        Dim keys As New List(Of Guid)
        Try
            keys.Add(NewUnit("TX1").Key)
            Dim units As New TTable(Of TUnit)("1 = 0")
            units.AddNew().SetValue("UCode", "TX2")
            Assert.True(units.Save())
            keys.Add(units(0).Key)
            ' Inside the transaction both rows count.
            Assert.Equal(2, Count("SELECT COUNT(*) FROM [tblUnits] WHERE [UCode] LIKE 'TX%'"))
        Finally
            ' Rolled back in Finally, so a failed assertion does not leave the shared data set in
            ' an open transaction.
            DS.RollbackTransaction()
        End Try

        ' After the rollback the data set holds no transaction, and neither row remains.
        Assert.Null(DS.Transaction)
        Assert.Equal(0, Count("SELECT COUNT(*) FROM [tblUnits] WHERE [UCode] LIKE 'TX%'"))
    End Sub

    <Fact>
    Public Sub CompanyAndYear_AreStampedOnSaveAndFilterTheLoad()
        DS.ExecuteNonQuery("DELETE FROM [tblDataStampTest]", 30)
        ' A row of company 8, year 3, which the filter for company 7 must keep out.
        DS.ExecuteNonQuery("INSERT INTO [tblDataStampTest] ([Key], [Name], [CompanyNr], [FinYearNr]) VALUES ('" & Guid.NewGuid().ToString() & "', 'fremd', 8, 3)", 30)
        DS.CompanyNr = 7
        DS.FinYearNr = 3
        Try
            ' With company 7 and year 3 set, a table without a filter still excludes the company-8
            ' row and loads empty.
            Dim rows As New TTable(Of TStamped)()
            Assert.Empty(rows)
            ' Only Name is set; company 7 and year 3 are expected to be stamped on save.
            rows.AddNew().SetValue("Name", "eigen")
            Assert.True(rows.Save())
            Assert.Equal(1, Count("SELECT COUNT(*) FROM [tblDataStampTest] WHERE [CompanyNr] = 7 AND [FinYearNr] = 3 AND [Name] = 'eigen'"))
            Assert.Equal("eigen", Assert.Single(New TTable(Of TStamped)()).Value(Of String)("Name"))

            ' A unique company number (tblCompanies) is the row's own and is not stamped.
            Dim companies As New TTable(Of TCompany)("1 = 0")
            ' With DS.CompanyNr still 7, company 4711 is expected to be stored under its own
            ' number.
            Dim company As TCompany = companies.AddNew()
            company.SetValue("CompanyNr", 4711)
            company.SetValue("CompanyName1", "Stempel")
            Assert.True(company.Save())
            Assert.Equal(1, Count("SELECT COUNT(*) FROM [tblCompanies] WHERE [CompanyNr] = 4711"))
        Finally
            ' Reset in Finally, so later tests do not load or save under company 7.
            DS.CompanyNr = 0
            DS.FinYearNr = 0
            DS.ExecuteNonQuery("DELETE FROM [tblCompanies] WHERE [CompanyNr] = 4711", 30)
        End Try
    End Sub

    <Fact>
    Public Sub RelatedObject_IsFoundThroughItsKeyAlsoUnsavedAndDroppedWhenTheKeyChanges()
        Dim kg As TUnit = NewUnit("REL1")
        Dim t As TUnit = NewUnit("REL2")
        Dim part As TPart = New TTable(Of TPart)("1 = 0").AddNew()
        ' Units must be set before SalesUnit is read, because the getter looks the unit up there.
        part.Units = New TTable(Of TUnit)("[UCode] LIKE 'REL%'")
        part.SetValue("SalesUnitKey", kg.Key)

        Assert.Equal("REL1", part.SalesUnit.Value(Of String)("UCode"))
        ' Naming the relation drops the cached REL1, so the next read finds REL2.
        part.SetValue("SalesUnitKey", t.Key, NameOf(TPart.SalesUnit))
        Assert.Equal("REL2", part.SalesUnit.Value(Of String)("UCode"))
        ' Without the relation name the cached REL2 stays, even though the key is REL1's again.
        part.SetValue("SalesUnitKey", kg.Key)
        Assert.Equal("REL2", part.SalesUnit.Value(Of String)("UCode"))
        part.ResetRelObjects()
        ' ResetRelObjects clears the cache, and the current key finds REL1.
        Assert.Equal("REL1", part.SalesUnit.Value(Of String)("UCode"))

        ' A new row of another list of the table is found by its key until it is cancelled.
        Dim added As TUnit = New TTable(Of TUnit)("1 = 0").AddNew()
        ' A new, unsaved unit of another table; it is found through its key although part.Units
        ' does not contain it.
        part.SetValue("SalesUnitKey", added.Key, NameOf(TPart.SalesUnit))
        Assert.Same(added, part.SalesUnit)
        Assert.DoesNotContain(added, part.Units)
        added.Cancel()
        part.ResetRelObjects()
        ' After the unit is cancelled and the cache is cleared, the key finds nothing.
        Assert.Null(part.SalesUnit)
    End Sub

    <Fact>
    Public Sub FailedValidation_StopsTheSaveWithItsColumnError()
        Dim companies As New TTable(Of TCompany)("1 = 0")
        Dim company As TCompany = companies.AddNew()
        company.SetValue("CompanyNr", 4712)

        ' No CompanyName1 is set, so validation stops the table save and nothing is written.
        Assert.False(companies.Save())
        Dim errors As ErrorMsgDictionary = company.GetRelErrorMsgs()
        Assert.Equal("Der Mandantenname fehlt.", Assert.Single(errors).Value.Message)
        ' The same message is available through the row's relation errors and under the column
        ' name in ErrorMsgs.
        Assert.Equal("Der Mandantenname fehlt.", CType(company, DataErrorInfo).ErrorMsgs("CompanyName1").Message)
        Assert.Equal(0, Count("SELECT COUNT(*) FROM [tblCompanies] WHERE [CompanyNr] = 4712"))
        company.SetValue("CompanyName1", "Gültig")
        Assert.True(companies.Save())
        Assert.Empty(company.GetRelErrorMsgs())
        ' Delete marks the row, and the following table save removes it from the database.
        Assert.True(company.Delete())
        Assert.True(companies.Save())
        Assert.Equal(0, Count("SELECT COUNT(*) FROM [tblCompanies] WHERE [CompanyNr] = 4712"))
    End Sub

    <Fact>
    Public Sub DependencyData_IsReportedAndDeletedWithTheRow()
        ' The dependency check works from the schema file that this path names.
        DS.DbdfFilePath = TestDb.SchemaFilePath
        DS.ExecuteNonQuery("DELETE FROM [tblFinYears] WHERE [CompanyNr] = 4713", 30)
        Dim company As TCompany = New TTable(Of TCompany)("1 = 0").AddNew()
        company.SetValue("CompanyNr", 4713)
        company.SetValue("CompanyName1", "Abhängig")
        Assert.True(company.Save())
        Dim year As TFinYear = New TTable(Of TFinYear)("1 = 0").AddNew()
        year.SetValue("CompanyNr", 4713)
        year.SetValue("FinYearNr", 1)
        Assert.True(year.Save())

        ' The year refers to the company, so the check reports one tblFinYears row and refuses the
        ' delete under the relation's present action.
        Dim infos As DependencyInfos = CanDeleteDependencyDataHelper.CanDeleteDependencyData(company)
        Dim info As DependencyInfo = Assert.Single(infos, Function(i) i.DBTableName = "tblFinYears")
        Assert.Equal(1, info.RowCount)
        Assert.False(infos.CanDelete)

        ' The relation from tblCompanies to tblFinYears in the data set's schema; switching it to
        ' DeleteWithWarnings allows the delete.
        Dim relation = DS.DbdfVersion.Tables.Find("tblCompanies").PkRelations.Cast(Of Ixtelix.Entity.DBShema.Relation)().Single(Function(r) r.FkTable.Name = "tblFinYears")
        relation.DependencyDataAction = DependencyUpdateAction.DeleteWithWarnings
        Try
            infos = CanDeleteDependencyDataHelper.CanDeleteDependencyData(company)
            Assert.True(infos.CanDelete)
            Assert.True(CanDeleteDependencyDataHelper.DeleteDependencyData(company, infos))
        Finally
            ' Set back in Finally, because the schema belongs to the shared data set and later
            ' tests see it.
            relation.DependencyDataAction = DependencyUpdateAction.CanNotDelete
        End Try
        ' The delete removes both the year and the company.
        Assert.Equal(0, Count("SELECT COUNT(*) FROM [tblFinYears] WHERE [CompanyNr] = 4713"))
        Assert.Equal(0, Count("SELECT COUNT(*) FROM [tblCompanies] WHERE [CompanyNr] = 4713"))
    End Sub

End Class
