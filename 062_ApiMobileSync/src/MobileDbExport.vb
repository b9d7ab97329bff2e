' Builds a new SQLite file for one mobile device, filled with the device's settings and copies of
' tour, address, object and cleaning-statistics data, and records a protocol of the run. Export
' checks the directory and file path, deletes any earlier file, opens the database through
' SqLiteDbManager, creates the tables, writes the device properties, then requeries and copies
' each source set. ExportAsync sets the progress target and runs Export on a background task.
Imports Ixtelix.Core.Logging

Public Class MobileDbExport
    Inherits BaseMobileSync

    Public Sub New(application As Common.IApplication, device As TechnicalData.Device)
        MyBase.New(application, device)
    End Sub

    Public Function Export() As Boolean
        Dim success As Boolean = True

        'update path
        If Not IO.Directory.Exists(Me.DbDir) Then Throw New InvalidOperationException(MobileSyncStrings.ErrDirectoryPathNotExist)
        ' A blank file name is replaced by CreateNewFileName; if DbFilePath is still blank after
        ' that, the next line throws.
        If String.IsNullOrWhiteSpace(Me.DbFileName) Then CreateNewFileName()
        If String.IsNullOrWhiteSpace(Me.DbFilePath) Then Throw New InvalidOperationException(MobileSyncStrings.ErrFilePathNotExist)

        'delete old db file:
        IO.File.Delete(Me.DbFilePath)

        Using dbm As SQLiteDB.SqLiteDbManager = SQLiteDB.SqLiteDbManager.CreateInstance
            ' The file at DbFilePath was just deleted, so CreateDbWhenNotExists is set to let the
            ' manager create it again.
            dbm.CreateDbWhenNotExists = True
            dbm.SqLiteDbPath = Me.DbFilePath
            Dim db As SQLiteDB.SQLiteDb = dbm.SQLiteDB

            ' DBLog is assigned through the DataHelper type name, not an instance, before any copy
            ' runs, so the copies use this export's logger.
            DataHelper.DBLog = Me.DBLog
            DBLog.InfoFormat(MobileSyncStrings.LogExpFilePath, Me.DbFilePath)
            DBLog.InfoFormat(MobileSyncStrings.LogExpDeviceInfoBefore, Device.DeviceName)
            DBLog.InfoFormat(MobileSyncStrings.LogStartTime, DateTime.Now)

            db.CreateTables()

            'set device properties to db:
            db.CompanyNr = Me.Application.CompanyNr
            db.DeviceName = Device.DeviceName
            db.AllowOverwritingData = Device.AllowOverwritingData
            db.DeactivateScanEmptyCont = Device.DeactivateScanEmptyCont
            db.NoReplaceTimelimitLow = Device.NoReplaceTimelimitLow
            db.NoReplaceTimelimitHigh = Device.NoReplaceTimelimitHigh
            db.AllowDeleteScanId = Device.AllowDeleteScanId
            db.ActivateLogFile = Device.ActivateLogFile

            ' A failing copy sets success to False, logs the exception as fatal and rethrows it.
            ' Finally still logs the end time and saves the protocol. Export therefore returns
            ' only after every copy has succeeded; a failure reaches the caller as the exception.
            Try
                'copy data to db:
                Dim partsManager As Parts.PartsManager = DirectCast(Me.Application.PartsManager, Parts.PartsManager)
                Dim addressManager As Address.AddressManager = DirectCast(Me.Application.AddressManager, Address.AddressManager)

                ' The same dictionary, holding only CompanyNr, goes to every CopyEntityData call.
                Dim helperData As New Dictionary(Of String, Object)
                helperData.Add("CompanyNr", Me.Application.CompanyNr)

                ' Each source set is requeried just before it is copied. The copy order is fixed:
                ' tour types, tours, tour addresses, digital types, container tours, addresses,
                ' object items, object types, statistics.
                ContainersCleaningManager.TourTypes.Requery()
                DataHelper.CopyEntityData(ContainersCleaningManager.TourTypes, db.TourTypes, db, helperData)

                ContainersCleaningManager.Tours.Requery()
                DataHelper.CopyEntityData(ContainersCleaningManager.Tours, db.Tours, db, helperData)

                ContainersCleaningManager.ToursAdrs.Requery()
                DataHelper.CopyEntityData(ContainersCleaningManager.ToursAdrs, db.ToursAdrs, db, helperData)

                TechnicalDataManager.DigitalTypes.Requery()
                DataHelper.CopyEntityData(TechnicalDataManager.DigitalTypes, db.DigitalTypes, db, helperData)

                ContainersCleaningManager.ContToAdrTours.Requery()
                DataHelper.CopyEntityData(ContainersCleaningManager.ContToAdrTours, db.ContToAdrTours, db, helperData)

                addressManager.Addresses.Requery()
                DataHelper.CopyEntityData(addressManager.Addresses, db.Addresses, db, helperData)

                partsManager.ObjectItems.Requery()
                DataHelper.CopyEntityData(partsManager.ObjectItems, db.ObjectItems, db, helperData)

                partsManager.ObjectTypes.Requery()
                DataHelper.CopyEntityData(partsManager.ObjectTypes, db.ObjectTypes, db, helperData)

                ContainersCleaningManager.CleanedStatistics.Requery()
                DataHelper.CopyEntityData(ContainersCleaningManager.CleanedStatistics, db.CleanedStatistics, db, helperData)

            Catch ex As Exception
                success = False
                DBLog.Fatal(ex)
                Throw
            Finally
                DBLog.InfoFormat(MobileSyncStrings.LogEndTime, DateTime.Now)
                Dim sb As New Text.StringBuilder
                ' success is False here only when the Catch ran, so the failure text goes with a
                ' rethrown exception.
                sb.Append(IIf(success, MobileSyncStrings.LogSuccesfully, MobileSyncStrings.LogFailed))
                sb.Append(": ")
                sb.AppendFormat(MobileSyncStrings.LogExpDeviceInfoAfter, Device.DeviceName)
                sb.AppendLine()
                sb.AppendFormat(MobileSyncStrings.LogExpFilePath, Me.DbFilePath)
                DBLog.Info(sb.ToString)

                ' The title combines the text "Export" with the device name, and AddDateToProtName
                ' adds a date to it.
                Dim title As String = TechnicalData.DBLogger.AddDateToProtName(String.Format(MobileSyncStrings.LogProtTitleTransferSpecific, "Export", Device.DeviceName))
                DBLog.SaveProtocol(sb.ToString, title)
            End Try
        End Using
        SQLiteDB.SqLiteDbManager.DestroyInstance()

        Return success
    End Function

    Public Async Function ExportAsync(progress As IProgress(Of Ixtelix.Tasks.ProgressInfo)) As System.Threading.Tasks.Task(Of Boolean)
        SetProgress(progress)
        ' Exceptions thrown by Export come back to the caller when it awaits this task.
        Return Await Task.Run(AddressOf Export)
    End Function

End Class
