Imports System.Collections.ObjectModel
Imports System.Globalization
Imports System.IO
Imports Api.ContainersCleaning
Imports Api.MobileSync
Imports Api.TechnicalData
Imports Ixtelix.Data.Core
Imports Xunit
Imports Mob = Api.SQLiteDB

''' <summary>
''' Each test gets a fresh application and a fresh temporary folder for device files, but shares one
''' ODBC test database whose tables are emptied before every test.
''' </summary>
Public Class ApiMobileSyncTests
    Implements IDisposable

    ''' <summary>
    ''' The central tables that export, import, the entity updater and the file monitor read or
    ''' write; they are created once per process and cleared before each test.
    ''' </summary>
    Private Shared ReadOnly Tables As String() = {"tblTours", "tblTourTypes", "tblTourToAdr", "tblContToAdrTour", "tblCleaned", "tblCleanedStatistics",
        "tblAddresses", "tblContacts", "tblObjectItems", "tblObjectTypes", "tblDigitalTypes", "tblDevices", "tblDeviceData", "tblProtocols",
        "tblProtocolTypes", "tblProtocolDetails", "tblScanedObjectItems", "tblErrorCorrectionTasks"}
    ''' <summary>
    ''' Shared across instances, so table creation and the report server's manager setup run once
    ''' per process even though each test builds a new instance.
    ''' </summary>
    Private Shared tablesCreated As Boolean
    Private ReadOnly App As New Api.Application()
    ''' <summary>
    ''' A unique folder per test instance, created in the constructor and deleted recursively in
    ''' Dispose, so device files from one test never reach another.
    ''' </summary>
    Private ReadOnly Dir As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())

    Public Sub New()
        If Not tablesCreated Then
            TestDb.CreateTables(Tables)
            RepSrvTestDb.NewManager()
            tablesCreated = True
        End If
        ' The tables outlive single tests, so every row is removed first; the counts and
        ' Assert.Single calls below depend on starting empty.
        For Each tbl In Tables
            TestDb.Execute("DELETE FROM [" & tbl & "]")
        Next
        Assert.True(App.SetConnection(ProviderName.Odbc, TestDb.ConnStr, Nothing))
        ' The transfer protocol publishes its key to the report server's variables.
        Assert.True(App.ReportServer.SetConnection(ProviderName.Odbc, TestDb.ConnStr, Nothing))
        Directory.CreateDirectory(Dir)
    End Sub

    ''' <summary>
    ''' Releases the shared SQLite manager before the folder and the device files in it are deleted.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Mob.SqLiteDbManager.DestroyInstance()
        Directory.Delete(Dir, True)
    End Sub

    Private ReadOnly Property Cc As ContainersCleaningManager
        Get
            Return App.ContainersCleaningManager
        End Get
    End Property

    ''' <summary>
    ''' The device name is also the device file's name prefix, and NoReplaceTimelimitLow is checked
    ''' again inside the exported file.
    ''' </summary>
    Private Function NewDevice(name As String) As Device
        Dim dev As Device = App.TechnicalDataManager.Devices.AddNew()
        dev.DeviceName = name
        dev.ActivateMonitoring = True
        dev.NoReplaceTimelimitLow = 15
        Assert.True(dev.Save(False), dev.Error)
        Return dev
    End Function

    ''' <summary>
    ''' A tour with one stop and one container on it.
    ''' </summary>
    Private Function NewTour(ByRef stp As ToursAdr, ByRef cont As ContToAdrTour) As Tour
        ' The stop refers to this address by its key, so the address is saved before the stop.
        Dim adr As Api.Address.Address = App.AddressManager.Addresses.AddNew()
        adr.Name1 = "Hauptstrasse 1"
        Assert.True(adr.Save(False), adr.Error)
        Dim tour As Tour = Cc.Tours.AddNew()
        tour.TourCode = "T1"
        Assert.True(tour.Save(False), tour.Error)
        stp = tour.ToursAdrs.AddNew()
        stp.AdrKey = adr.Key
        stp.IsActive = True
        Assert.True(stp.Save(False), stp.Error)
        ' Valid from a month ago until the end of 2099, so the container is current on any run
        ' date; its ScanId "A1" reappears as the cleaning's CleanID and in its hash.
        cont = stp.ContToAdrTours.AddNew()
        cont.ContTypeKey = Guid.NewGuid()
        cont.Amount = 1
        cont.ValidFrom = Date.Today.AddMonths(-1)
        cont.ValidTo = New Date(2099, 12, 31)
        cont.ScanId = "A1"
        Assert.True(cont.Save(False), cont.Error)
        Return tour
    End Function

    ''' <summary>
    ''' The argument is put into the SQL as written, so callers pass a bracketed table name and may
    ''' add a WHERE clause.
    ''' </summary>
    Private Shared Function Count(from As String) As Integer
        Using conn = TestDb.Open(), cmd As New Odbc.OdbcCommand("SELECT COUNT(*) FROM " & from, conn)
            Return CInt(cmd.ExecuteScalar())
        End Using
    End Function

    <Fact>
    Public Sub Export_WritesTheToursStopsAndContainersIntoTheDeviceFile()
        Dim stp As ToursAdr = Nothing, cont As ContToAdrTour = Nothing
        Dim tour = NewTour(stp, cont)
        ' DbDir points the export at the temporary folder; the file path it picks is then read
        ' back through DbFilePath.
        Dim exp As New MobileDbExport(App, NewDevice("Scanner1")) With {.DbDir = Dir}
        Assert.True(exp.Export())

        Assert.StartsWith("Scanner1", Path.GetFileName(exp.DbFilePath))
        Using db As New Mob.SQLiteDb(exp.DbFilePath)
            Assert.Equal("Scanner1", db.DeviceName)
            Assert.Equal(15, db.NoReplaceTimelimitLow)
            ' Picks the exported tour by its key, then compares the code given in NewTour.
            Assert.Equal("T1", Assert.Single(db.Tours, Function(t) t.Key = tour.Key).TourCode)
            Assert.Equal(stp.AdrKey, Assert.Single(db.ToursAdrs).AdrKey)
            Dim devCont = Assert.Single(db.ContToAdrTours)
            ' The container in the file keeps its link to the stop through the stop's key.
            Assert.Equal(stp.Key, devCont.TourAdrKey)
            Assert.Equal("A1", devCont.ScanId)
        End Using
    End Sub

    ''' <summary>
    ''' A device file as the scanner leaves it: a finished tour, one cleaning, one scan with an
    ''' error (level 4) and an info line in its protocol.
    ''' </summary>
    Private Function NewDeviceFile(tour As Tour, stp As ToursAdr, cont As ContToAdrTour) As String
        ' The device name followed by a digit-only timestamp, the same naming the archive test
        ' uses for files it places in the input folder.
        Dim file = Path.Combine(Dir, "Scanner1" & "20240131143000.db3")
        Dim cleanDate = New Date(2024, 1, 31, 10, 15, 0)
        Dim scanKey = Guid.NewGuid()
        Using db As New Mob.SQLiteDb(file)
            db.CreateTables()
            db.DeviceName = "Scanner1"
            db.InsertOrReplace(New Mob.TourInfo With {.Key = tour.Key, .Status = 2})
            db.InsertOrReplace(New Mob.Tour With {.Key = tour.Key, .TourCode = tour.TourCode})
            ' The fingerprint the central tblCleaned computes from the same values.
            Dim hash = stp.AdrKey.ToString() & cont.ContTypeKey.ToString() & tour.Key.ToString() & cont.Key.ToString() &
                cleanDate.ToString("G", DateTimeFormatInfo.InvariantInfo) & "A1" & "1" & App.CompanyNr.ToString()
            ' The cleaning's fields are the same values that went into the hash: stop address,
            ' container type, tour, container, date in invariant "G" format, CleanID "A1", one
            ' cleaned and the company number; Price1 12.5 is checked after import.
            db.InsertOrReplace(New Mob.Cleaned With {.Key = Guid.NewGuid(), .AdrKey = stp.AdrKey, .TourKey = tour.Key, .ContTypeKey = cont.ContTypeKey,
                .ContToAdrTourKey = cont.Key, .CleanDate = cleanDate, .CleanID = "A1", .NbrCleaned = 1, .Price1 = 12.5, .Creator = "Scanner1", .HashCode = hash})
            ' Scan "B7" does not match the container's "A1"; scanKey links it to the error line
            ' that follows.
            db.InsertOrReplace(New Mob.ScanedObjectItem With {.Key = scanKey, .TourKey = tour.Key, .TourToAdrKey = stp.Key, .ContToAdrTourKey = cont.Key,
                .ScanId = "B7", .DateEditedMobile = cleanDate, .Creator = "Scanner1"})
            ' The level-4 line points to the scan through ScanedObjItmKey; the import is expected
            ' to turn it into exactly one error correction task.
            db.InsertOrReplace(New Mob.ProtocolDetail With {.Key = Guid.NewGuid(), .LogDate = cleanDate, .LogLevel = 4, .LogText = "B7 unbekannt",
                .Creator = "Scanner1", .TourKey = tour.Key, .ScanedObjItmKey = scanKey})
            db.InsertOrReplace(New Mob.ProtocolDetail With {.Key = Guid.NewGuid(), .LogDate = cleanDate.AddSeconds(1), .LogLevel = 2, .LogText = "Tour beendet",
                .Creator = "Scanner1", .TourKey = tour.Key})
            ' Commits the inserted rows before the database is closed, so the importer reads them
            ' from the file.
            db.Commit()
        End Using
        Return file
    End Function

    ' Import asks through WPF message boxes (PresentationFramework), which Mono lacks; the date range
    ' filters of the lists it merges into need SQL Server's reading of their date text.
    <Fact(Skip:="WPF (PresentationFramework) and SQL Server date filters; runs on Windows")>
    Public Sub Import_TakesOverCleaningsScansAndErrorTasksOnce()
        Dim stp As ToursAdr = Nothing, cont As ContToAdrTour = Nothing
        Dim tour = NewTour(stp, cont)
        Dim dev = NewDevice("Scanner1")
        Dim file = NewDeviceFile(tour, stp, cont)

        ' Two runs over the same file: after each run every count must still be 1, so the second
        ' run has to recognise what it already took over and add nothing.
        For run = 1 To 2
            ' A new importer per run, so nothing kept from the first run can hide duplicates in
            ' the second.
            Dim imp As New MobileDbImport(App) With {.DbDir = Dir, .DbFileName = Path.GetFileName(file)}
            Assert.Equal(dev.Key, imp.GetDevice().Key)
            Assert.Equal(0, imp.Import())
            Assert.Equal(1, Count("[tblCleaned]"))
            Assert.Equal(1, Count("[tblScanedObjectItems]"))
            Assert.Equal(1, Count("[tblProtocolDetails] WHERE [LogText] = 'B7 unbekannt'"))
            Assert.Equal(1, Count("[tblErrorCorrectionTasks]"))
            Using db As New Mob.SQLiteDb(file)
                ' The import marks the file as taken over; the reset below lets the second run
                ' read the file again.
                Assert.True(db.DataImported)
                ' The second run takes the same file in again without asking.
                db.DataImported = False
            End Using
        Next
        ' After both runs there is still only one cleaning, and its price comes from the file.
        Dim cln As Cleaned = Assert.Single(Cc.Cleaneds)
        Assert.Equal(12.5D, cln.Price1)
        Assert.Equal("B7 unbekannt", Assert.Single(App.TechnicalDataManager.ErrorCorrectionTasks).LogText)
    End Sub

    <Fact>
    Public Sub EntityDataUpdater_UpdateOnlyChangesKnownContainersAndAddsNone()
        Dim stp As ToursAdr = Nothing, cont As ContToAdrTour = Nothing
        NewTour(stp, cont)
        ' One entry matches the saved container's key and carries a new ScanId and Amount; the
        ' other has a key that is not known centrally.
        Dim src As New ObservableCollection(Of Mob.ContToAdrTour) From {
            New Mob.ContToAdrTour With {.Key = cont.Key, .ScanId = "C9", .Amount = 5},
            New Mob.ContToAdrTour With {.Key = Guid.NewGuid(), .ScanId = "X"}}
        ' UpdateOnly with only ScanId listed: known keys get ScanId, unknown keys are skipped and
        ' all other properties are left alone.
        Dim up As New EntityDataUpdater(Of ObservableCollection(Of Mob.ContToAdrTour), ContToAdrTours)(src, stp.ContToAdrTours, DBLogger.Log) With {
            .UpdateMode = UpdateMode.UpdateOnly, .PropNameOfKey = "Key", .UpdateProperties = {"ScanId"}}
        Assert.True(up.UpdateData())

        ' One row remains, so the unknown key was not added; ScanId changed to "C9" while Amount
        ' stayed 1 instead of the source's 5.
        Dim saved = Cc.ContToAdrTours.Cast(Of ContToAdrTour).ToList()
        Assert.Equal("C9", Assert.Single(saved).ScanId)
        Assert.Equal(1, saved(0).Amount)
    End Sub

    <Fact>
    Public Sub EntityDataUpdater_UpdateAndAddTakesNewerAndUnknownStatistics()
        Dim typeA = Guid.NewGuid(), typeB = Guid.NewGuid()
        ' Central rows: "111" is saved earlier than the device rows' date and "222" later; both
        ' start with typeA.
        For Each id In {"111", "222"}
            Dim stat As CleanedStatistic = Cc.CleanedStatistics.AddNew()
            stat.BarCodeCleanId = id
            stat.ObjectTypeKey = typeA
            stat.SavedDate = If(id = "111", New Date(2024, 1, 10), New Date(2024, 3, 1))
        Next
        Assert.True(Cc.CleanedStatistics.Save(False))

        ' As the import sends them: 111 newer on the device, 222 newer centrally, 333 new.
        Dim src As New ObservableCollection(Of Mob.CleanedStatistic)(
            {"111", "222", "333"}.Select(Function(id) New Mob.CleanedStatistic With {.Key = Guid.NewGuid(), .BarCodeCleanId = id, .ObjectTypeKey = typeB, .SavedDate = New Date(2024, 2, 1)}))
        ' Rows are matched on BarCodeCleanId, and SavedDate decides which side is newer: a device
        ' row only replaces a central one when its date is later, and unknown ids are added.
        Dim up As New EntityDataUpdater(Of ObservableCollection(Of Mob.CleanedStatistic), CleanedStatistics)(src, Cc.CleanedStatistics, DBLogger.Log) With {
            .UpdateMode = UpdateMode.UpdateAndAdd, .PropNameOfKey = "BarCodeCleanId", .CheckDatePropName = "SavedDate",
            .UpdateProperties = {"ObjectIdMan", "ObjectTypeKey", "BarCodeCleanId", "RfidCleanId", "SavedDate"}}
        Assert.True(up.UpdateData())

        ' Reloads from the database, so the results reflect saved rows and not only objects held
        ' in memory.
        Cc.CleanedStatistics.Requery()
        Dim byId = Cc.CleanedStatistics.Cast(Of CleanedStatistic).ToDictionary(Function(s) s.BarCodeCleanId, Function(s) s.ObjectTypeKey)
        ' Three rows: "111" took the device's typeB because it was newer there, "222" kept typeA
        ' because the central date is later, and "333" was added.
        Assert.Equal(3, byId.Count)
        Assert.Equal(typeB, byId("111"))
        Assert.Equal(typeA, byId("222"))
        Assert.Equal(typeB, byId("333"))
    End Sub

    <Fact>
    Public Sub Archive_KeepsTheFileForRestoreAndRemovesItFromTheFolder()
        Dim dev = NewDevice("Scanner1")
        ' Creates a folder for each device below Dir, with the input and archive subfolders used
        ' below.
        DeviceExtension.CreateDeviceFolders(App.TechnicalDataManager.Devices, Dir, True)
        Dim file = Path.Combine(Dir, "Scanner1", DeviceExtension.InputFolderName, "Scanner120240131143000.db3")
        Using db As New Mob.SQLiteDb(file)
            db.CreateTables()
            db.DeviceName = "Scanner1"
        End Using
        ' Releases the shared SQLite manager after writing, before the raw bytes are captured;
        ' these bytes are what the archive must return.
        Mob.SqLiteDbManager.DestroyInstance()
        Dim bytes = IO.File.ReadAllBytes(file)

        Dim mngr As New MobileMonitorManager(App, Dir, Nothing, Nothing)
        ' Scans from the root folder into FileListInternal, where the file shows up as New.
        mngr.GetFiles(mngr.RootDir.DirInfo, 1)
        Dim fileItem = Assert.Single(mngr.FileListInternal)
        Assert.Equal(FileStatus.New, fileItem.Status)
        ' Archiving has to succeed before the file is deleted; afterwards the file is gone from
        ' both the disk and the list.
        Assert.True(mngr.Archivate(fileItem, dev))
        Assert.True(mngr.DeleteFile(fileItem))
        Assert.False(IO.File.Exists(file))
        Assert.Empty(mngr.FileListInternal)

        ' The device's archive folder lists the file again, with the content a restore writes back.
        Dim archive = mngr.FindDirectory("Scanner1", DeviceExtension.ArchiveFolderName)
        ' Loads the archive folder's entries into the same list, now emptied by the delete.
        mngr.LoadHistory(archive, mngr.FileListInternal)
        Dim hist = Assert.Single(mngr.FileListInternal)
        Assert.Equal(FileStatus.Archive, hist.Status)
        ' The archived content is byte for byte what was on disk before archiving.
        Assert.Equal(bytes, hist.DeviceData.FileDataRead())
    End Sub

End Class
