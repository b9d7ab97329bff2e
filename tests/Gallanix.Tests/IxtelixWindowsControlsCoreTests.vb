Imports Gallanix.Dal
Imports Ixtelix.Data.Core
Imports Ixtelix.Windows.Controls.Core
Imports Xunit

Public Class IxtelixWindowsControlsCoreTests

    ''' <summary>
    ''' Shared, so the table is dropped and created only once per test run. xUnit builds a new
    ''' instance for each test, so the constructor itself runs every time.
    ''' </summary>
    Private Shared tablesCreated As Boolean
    Private ReadOnly DS As GallanixDataSet = GallanixDataSet.GetInstance

    Public Sub New()
        If Not tablesCreated Then
            TestDb.CreateTables("tblUnits")
            tablesCreated = True
        End If
        ' The data set is one shared instance, so it is only reconnected when another test has
        ' left it on a different connection string.
        If DS.ConnectionString <> TestDb.ConnStr Then Assert.True(New TManager().SetConnection(ProviderName.Odbc, TestDb.ConnStr, Nothing))
        ' Removes rows from earlier tests; every code used here starts with MV, which is also the
        ' filter the table in the test reads.
        DS.ExecuteNonQuery("DELETE FROM [tblUnits] WHERE [UCode] LIKE 'MV%'", 30)
    End Sub

    Private Function CountUnits(code As String) As Integer
        Return CInt(DS.ExecuteScalar("SELECT COUNT(*) FROM [tblUnits] WHERE [UCode] = '" & code & "'", 30))
    End Function

    <Fact>
    Public Sub MainViewModel_CreatesSavesCancelsAndDeletesRows()
        ' The table is loaded with the same MV filter, so it holds only this test's rows.
        Dim vm As New MainViewModel(New TTable(Of TUnit)("[UCode] LIKE 'MV%'"))
        Dim changes As New List(Of Object)
        AddHandler vm.CurrentChanged, Sub(s, e) changes.Add(vm.Current)

        Assert.True(vm.CreateNew())
        Dim unit As TUnit = Assert.IsType(Of TUnit)(vm.Current)
        unit.SetValue("UCode", "MV1")
        Assert.True(vm.Save())
        Assert.Equal(1, CountUnits("MV1"))

        ' Abbrechen holt den gespeicherten Wert zurück.
        unit.SetValue("UCode", "MV2")
        Assert.True(vm.Cancel())
        Assert.Equal("MV1", unit.Value(Of String)("UCode"))

        ' Ein neuer, abgebrochener Datensatz fällt weg; der erste der Liste wird der aktuelle.
        Assert.True(vm.CreateNew())
        Assert.True(vm.Cancel())
        Assert.Same(unit, vm.Current)
        ' ItemsSource is the table passed in. After the cancelled new row drops out, only the
        ' saved unit remains.
        Assert.Equal(1, CType(vm.ItemsSource, TTable(Of TUnit)).Count)

        Assert.True(vm.Delete())
        Assert.Null(vm.Current)
        Assert.Equal(0, CountUnits("MV1"))
        ' The count covers every CurrentChanged raised from the first CreateNew up to Delete.
        ' Adding or removing a step above changes it.
        Assert.Equal(4, changes.Count)
    End Sub

End Class
