Imports Api.CarsPool
Imports Gallanix.Dal
Imports Ixtelix.Data
Imports Ixtelix.Data.Core
Imports Xunit

Public Class ApiCarsPoolTests

    Private Shared tablesCreated As Boolean
    Private ReadOnly DS As GallanixDataSet = GallanixDataSet.GetInstance

    Public Sub New()
        ' Besides the named tables, the list takes every active schema table that has a relation
        ' whose primary-key table is tblDrivers; the IsNot Nothing check skips relations without a
        ' primary-key table.
        If Not tablesCreated Then
            ' With the tables that refer to drivers (checked before a driver is deleted).
            TestDb.CreateTables(TestDb.Schema.ActiveTables.Where(Function(t) {"tblDrivers", "tblDriverGroups", "tblDriverStat", "tblDriverQuali", "tblVehicles", "tblCarTypes", "tblCarStatus"}.Contains(t.Name) OrElse
                t.Relations.Any(Function(r) r.PkTable IsNot Nothing AndAlso r.PkTable.Name = "tblDrivers")).Select(Function(t) t.Name).ToArray())
            tablesCreated = True
        End If
        ' Switches the shared data set to the test database only when it points elsewhere; the
        ' schema file path is set for every test.
        If DS.ConnectionString <> TestDb.ConnStr Then Assert.True(New CarsPoolManager(Nothing).SetConnection(ProviderName.Odbc, TestDb.ConnStr, Nothing))
        DS.DbdfFilePath = TestDb.SchemaFilePath
    End Sub

    ''' <summary>
    ''' Each driver gets a new employee key because two drivers may not share one, as
    ''' SecondDriver_ForTheSameEmployee_IsRefused shows. A link row is added for each qualification
    ''' and saved with the driver. The driver's Error text goes to the assertion so that a failed
    ''' save shows why.
    ''' </summary>
    Private Shared Function NewDriver(mgr As CarsPoolManager, ParamArray qualis() As DriverQuali) As Driver
        Dim drv As Driver = mgr.Drivers.AddNew()
        drv.EmpKey = Guid.NewGuid()
        drv.DriverLicense = "C1E"
        For Each q In qualis
            drv.DriverToDriverqualis.AddNew().QualiKey = q.Key
        Next
        Assert.True(drv.Save(False), drv.Error)
        Return drv
    End Function

    Private Shared Function NewQuali(mgr As CarsPoolManager, desc As String) As DriverQuali
        Dim q As DriverQuali = mgr.DriverQualis.AddNew()
        q.QualiDesc = desc
        Assert.True(q.Save(False))
        Return q
    End Function

    <Fact>
    Public Sub Driver_WithTwoQualifications_IsSavedAndReadBack()
        Dim mgr As New CarsPoolManager(Nothing)
        Dim drv = NewDriver(mgr, NewQuali(mgr, "ADR"), NewQuali(mgr, "Kran"))

        ' A fresh manager reads the stored driver, so the qualification links come from the
        ' database.
        Dim read As Driver = New CarsPoolManager(Nothing).Drivers.Find(drv.Key)
        Assert.Equal(drv.EmpKey, read.EmpKey)
        Assert.Equal("C1E", read.DriverLicense)
        ' The descriptions are sorted because the order of the links is not part of the check.
        Assert.Equal({"ADR", "Kran"}, read.DriverToDriverqualis.Select(Function(l) l.Quali.QualiDesc).OrderBy(Function(d) d).ToArray())
    End Sub

    <Fact>
    Public Sub SecondDriver_ForTheSameEmployee_IsRefused()
        Dim mgr As New CarsPoolManager(Nothing)
        Dim first = NewDriver(mgr)
        Dim second As Driver = mgr.Drivers.AddNew()
        second.EmpKey = first.EmpKey
        ' The second driver is refused on the shared employee key alone, and afterwards the
        ' database still holds only one driver for that key.
        Assert.False(second.Save(False))
        Assert.Contains("schon einmal verwendet", second.Error)
        Assert.Single(New CarsPoolManager(Nothing).Drivers.Where(Function(d) d.EmpKey = first.EmpKey))
    End Sub

    <Fact>
    Public Sub Vehicle_WithTypeAndStatus_IsSaved_ButNotWithoutName()
        Dim mgr As New CarsPoolManager(Nothing)
        Dim type As CarType = mgr.CarTypes.AddNew()
        type.Desc = "Kipper"
        Assert.True(type.Save(False))
        Dim status As CarStatus = mgr.CarStatuses.AddNew()
        status.DescInternal = "Im Einsatz"
        Assert.True(status.Save(False))

        Dim veh As Vehicle = mgr.Vehicles.AddNew()
        veh.CarTypeKey = type.Key
        veh.StatusKey = status.Key
        ' Type and status are set but the name is empty, so the save fails with that message;
        ' setting Carname lets it pass.
        Assert.False(veh.Save(False))
        Assert.Equal("Der Name darf nicht leer sein.", veh.Error)
        veh.Carname = "ZH 12345"
        Assert.True(veh.Save(False), veh.Error)

        Dim read As Vehicle = New CarsPoolManager(Nothing).Vehicles.Find(veh.Key)
        ' Read through a fresh manager, the vehicle finds its type and status from the stored
        ' keys; the status's ToString gives its DescInternal text.
        Assert.Equal("Kipper", read.CarType.Desc)
        Assert.Equal("Im Einsatz", read.Status.ToString())
    End Sub

    <Fact>
    Public Sub DeletingADriver_RemovesItsQualificationLinks()
        Dim mgr As New CarsPoolManager(Nothing)
        Dim drv = NewDriver(mgr, NewQuali(mgr, "Stapler"))
        Dim read As Driver = New CarsPoolManager(Nothing).Drivers.Find(drv.Key)

        ' As the drivers window deletes (DataUIHelper.DeleteWithMsg without its questions).
        Dim infos = CanDeleteDependencyDataHelper.CanDeleteDependencyData(read)
        Assert.True(infos.CanDelete)
        Assert.True(CanDeleteDependencyDataHelper.DeleteDependencyData(read, infos))
        Dim after As New CarsPoolManager(Nothing)
        Assert.Null(after.Drivers.Find(drv.Key))
        ' The qualification itself remains; only its link to the deleted driver is gone.
        Assert.Empty(after.DriverQualis.Single(Function(q) q.QualiDesc = "Stapler").DriverToDriverqualis)
    End Sub

End Class
