' Imports a tablet's SQLite database into the main data store. GetDevice works out which known
' Device the file came from and stores it in Me.Device, which Import requires, so GetDevice must
' be called first. Import asks the user to confirm unfinished tours and repeated imports. It then
' copies cleaned records, scanned items and protocol details, updates container data per tour
' address and merges cleaned statistics, all inside one GallanixDataSet transaction. Both methods
' open the file through the shared SqLiteDbManager instance and call DestroyInstance when done.
' ImportAsync runs Import on a thread-pool task after registering a progress reporter.
Imports System.Collections.ObjectModel
Imports System.Windows
Imports System.Text
Imports Api.SQLiteDB
Imports Api.TechnicalData
Imports Api.ContainersCleaning
Imports Ixtelix.Data
Imports Ixtelix.Tasks
Imports Ixtelix.Core
Imports Ixtelix.Core.Logging
Imports Gallanix.Dal

''' <summary>
''' DbFilePath, Device, DBLog, TechnicalDataManager and SetProgress are used through Me but not
''' declared here, so they come from BaseMobileSync.
''' </summary>
Public Class MobileDbImport
  Inherits BaseMobileSync

#Region " Construction and Destruction"

  Public Sub New(ByVal application As Api.Common.IApplication)
    MyBase.New(application)
  End Sub

#End Region

#Region " Get Device from SqLite DB on Tablet"
  ''' <summary>
  ''' Tries three names in order: the stored DeviceName, the Creator of the first protocol detail,
  ''' then the file name without its last 14 characters. Throws InvalidOperationException if the
  ''' path is blank or the file is missing. If nothing matches, Me.Device is set to Nothing, and
  ''' Import will then throw.
  ''' </summary>
  Public Function GetDevice() As Device
    If String.IsNullOrWhiteSpace(DbFilePath) Then
      Throw New InvalidOperationException(MobileSyncStrings.ErrNoDirectoryPath)
    End If
    If Not IO.File.Exists(DbFilePath) Then
      Throw New InvalidOperationException(MobileSyncStrings.ErrDirectoryPathNotExist)
    End If
    Dim dev As Device = Nothing
    Using dbMan = SqLiteDbManager.CreateInstance
      dbMan.SqLiteDbPath = DbFilePath
      With dbMan.SQLiteDB
        Dim devName = ""
        ' Reading DeviceName may throw; the exception is swallowed so the name stays empty and the
        ' fallbacks below still run.
        Try
          devName = .DeviceName
        Catch ex As Exception
        End Try
        ' The protocol-detail fallback is tried only when the stored name is blank and at least
        ' one detail exists.
        If String.IsNullOrWhiteSpace(devName) AndAlso
          (.ProtocolDetails IsNot Nothing) AndAlso
          (.ProtocolDetails.Count > 0) Then
          Dim pdet As Api.SQLiteDB.ProtocolDetail = (From itm In .ProtocolDetails Select itm).FirstOrDefault
          If (pdet IsNot Nothing) Then
            devName = pdet.Creator
            ' Writes the recovered name back into the tablet database so later opens can read it
            ' directly; a failed write is ignored.
            TrySetDeviceName(dbMan.SQLiteDB, devName)
          End If
        End If
        dev = GetDevice(devName)
        If dev Is Nothing Then
          ' Example: a 20-character file name such as "ABCDEF" followed by 14 more characters
          ' yields "ABCDEF". A name of 14 characters or fewer leaves devName unchanged, so the
          ' retry repeats the earlier lookup.
          Dim fname = IO.Path.GetFileNameWithoutExtension(DbFilePath)
          If fname.Length > 14 Then
            devName = fname.Substring(0, fname.Length - 14)
          End If
          dev = GetDevice(devName)
          If dev IsNot Nothing Then
            ' Stores the device's own spelling of the name, because the match is case-insensitive.
            TrySetDeviceName(dbMan.SQLiteDB, dev.DeviceName)
          End If
        End If
      End With
    End Using
    ' Releases the shared manager instance after the Using block has disposed its handle.
    SqLiteDbManager.DestroyInstance()
    Me.Device = dev
    Return Me.Device
  End Function

  ''' <summary>
  ''' Returns False when db is Nothing or the DeviceName setter throws, and True otherwise. Callers
  ''' here ignore the result.
  ''' </summary>
  Private Shared Function TrySetDeviceName(db As Api.SQLiteDB.SQLiteDb, name As String) As Boolean
    If db Is Nothing Then
      Return False
    End If
    Dim res = True
    Try
      db.DeviceName = name
    Catch ex As Exception
      res = False
    End Try
    Return res
  End Function

#End Region

#Region " Import SqLite DB from Tablet"

  ''' <summary>
  ''' Return codes are 0 for success, 1 when the file holds no data, 2 when the user declines an
  ''' unfinished tour and 3 when the user declines a repeated import. On failure erg becomes 4 for
  ''' the Finally block, but the exception is rethrown, so callers never receive 4.
  ''' </summary>
  Public Function Import() As Integer
    If (Me.Device Is Nothing) Then
      Throw New InvalidOperationException(MobileSyncStrings.ErrMobileImportNoDeviceFound)
    End If
    If String.IsNullOrWhiteSpace(DbFilePath) Then
      Throw New InvalidOperationException(MobileSyncStrings.ErrFilePathNotExist)
    End If
    If Not IO.File.Exists(DbFilePath) Then
      Throw New InvalidOperationException(String.Format(MobileSyncStrings.ErrFilePathNotFound, DbFilePath))
    End If
    Dim erg = 0
    Dim userStop As Boolean = False
    Try
    Using dbMan = SqLiteDbManager.CreateInstance
      dbMan.SqLiteDbPath = DbFilePath
      With dbMan.SQLiteDB
        ' Shares this import's log with DataHelper so CopyEntityData writes into the same log.
        Api.DataHelper.DBLog = DBLog
        DBLog.InfoFormat(MobileSyncStrings.LogImpFilePath, DbFilePath)
        ' Only protocol details, scanned items and cleaned records are counted; a file holding
        ' only tours or statistics returns 1 here.
        Dim dataCount = 0
        dataCount += .ProtocolDetails.Count
        dataCount += .ScanedObjectItems.Count
        dataCount += .Cleaneds.Count
        If dataCount = 0 Then
          Dim msg = MobileSyncStrings.MsgMobileImportNoDataFound
          DBLog.Warning(msg)
          MessageBox.Show(msg, MobileSyncStrings.MsgMobileImportTitle, MessageBoxButton.OK, MessageBoxImage.Warning)
          erg = 1
          ' This return, and the one for code 2, happen before the inner Try, so no end log,
          ' protocol save or cache reset takes place; the outer Finally still destroys the
          ' manager.
          Return erg
        End If
        Dim tourActivCount As Integer = 0
        Dim tourSkippedCount As Integer = 0
        ' Status 1 marks a tour still in progress; a single such tour triggers the prompt below.
        For Each tInfo As TourInfo In .TourInfos
          If tInfo.Status = 1 Then
            tourActivCount += 1
          End If
          If tInfo.Status > 1 Then
            tourSkippedCount += 1
          End If
        Next
        If tourActivCount > 0 AndAlso dataCount > 0 Then
          Dim msgWarningNotFinished = MobileSyncStrings.MsgMobileImportTourNotFinished
          DBLog.Warning(msgWarningNotFinished)
          ' The dialog defaults to No, so pressing Enter cancels the import.
          If MessageBox.Show(msgWarningNotFinished, MobileSyncStrings.MsgMobileImportTitle,
                             MessageBoxButton.YesNo, MessageBoxImage.Exclamation, MessageBoxResult.No) = MessageBoxResult.No Then
            erg = 2
            userStop = True
            DBLog.Warning(MobileSyncStrings.MsgMobileImportAnswerNoImportCanceled)
            Return erg
          Else
            DBLog.Warning(MobileSyncStrings.MsgMobileImportAnswerYesImportContinue)
          End If
        End If
        ' Stays Guid.Empty unless a protocol is created and kept; the Finally block creates
        ' correction tasks only for a non-empty key.
        Dim protImportKey As Guid = Nothing
        Try
          ' A database already marked as imported needs two Yes answers; either No returns 3 from
          ' inside the Try, so the Finally block logs the run as canceled.
          If .DataImported Then
            Dim msgWarningDataImportAgain = String.Format(MobileSyncStrings.MsgMobileImportWarningDataImportAgain, DbFilePath, .DataImportedDate)
            DBLog.Warning(msgWarningDataImportAgain)
            If MessageBox.Show(msgWarningDataImportAgain, MobileSyncStrings.MsgMobileImportTitle,
                               MessageBoxButton.YesNo, MessageBoxImage.Warning, MessageBoxResult.No) = MessageBoxResult.No Then
              erg = 3
              userStop = True
              DBLog.Warning(MobileSyncStrings.MsgMobileImportAnswerNoImportCanceled)
              Return erg
            Else
              DBLog.Warning(MobileSyncStrings.MsgMobileImportAnswerYesImportAgain)
              DBLog.Warning(MobileSyncStrings.MsgMobileImportReallyTakeOverDataAgain)
              If MessageBox.Show(MobileSyncStrings.MsgMobileImportReallyTakeOverDataAgain, MobileSyncStrings.MsgMobileImportTitle,
                               MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = MessageBoxResult.No Then
                erg = 3
                userStop = True
                DBLog.Warning(MobileSyncStrings.MsgMobileImportAnswerNoImportCanceled)
                Return erg
              Else
                DBLog.Warning(MobileSyncStrings.MsgMobileImportAnswerYesImportAgain)
              End If
            End If
          End If
          Dim protType As ProtocolType = TechnicalDataManager.GetProtocolType(ProtcolTypeCode.MobileImport)
          ' Every write below runs inside this transaction, which is committed after the
          ' statistics merge or rolled back in the Catch.
          GallanixDataSet.GetInstance.BeginTransaction()
          DBLog.InfoFormat(MobileSyncStrings.LogImpDeviceInfoBefore, Me.Device.DeviceName)
          DBLog.InfoFormat(MobileSyncStrings.LogStartTime, Now())
          Dim protocol As Api.TechnicalData.Protocol = Nothing
          ' protocol is assigned inside this lambda and its Key is read right after the call, so
          ' the lambda must have finished by then.
          WpfRaiseEventHelper.SafeRaiseEventOnDispatcher(Sub()
                                                           protocol = TechnicalDataManager.Protocols.AddNew()
                                                           protocol.ProtocolTypeKey = protType.Key
                                                           protocol.ProtocolTypeCode = protType.TypeCode
                                                           protocol.ProtocolDate = Now()
                                                           protocol.ProtocolSource = True
                                                           protocol.ProtocolName = String.Format(MobileSyncStrings.LogProtTitleMobileProtocol, Me.Device.DeviceName)
                                                           protocol.ProtocolDesc = String.Format(MobileSyncStrings.LogProtDescTakeMobileProtocol, Me.Device.DeviceName, Me.DbFilePath)
                                                           If (.ProtocolDetails.Count > 0) Then
                                                             ' Appends " - " and the latest LogDate in the
                                                             ' current culture's general short date-time format.
                                                             Dim lastProtDetail = (From itm In .ProtocolDetails Order By itm.LogDate Descending Select itm).FirstOrDefault
                                                             If lastProtDetail IsNot Nothing Then
                                                               protocol.ProtocolName &= $" - {lastProtDetail.LogDate:g}"
                                                             End If
                                                           End If
                                                           protocol.Save(False)
                                                         End Sub)
          protImportKey = protocol.Key
          ' These keys are passed to CopyEntityData for scanned items and protocol details;
          ' cleaned records are copied without them.
          Dim pkValues As New Dictionary(Of String, Object) From {
          {"ProtocolKey", protocol.Key},
          {"DeviceKey", Me.Device.Key}
          }
          If .Cleaneds.Count > 0 Then
            ' Narrows the target Cleaneds to the date range spanned by the incoming rows before
            ' copying, with "HashCode" given as the matching property.
            Dim maxDate = Ixtelix.Core.DateExtensions.RoundMiliseconds((From itm In .Cleaneds Select itm.CleanDate).Max, 3)
            Dim minDate = Ixtelix.Core.DateExtensions.RoundMiliseconds((From itm In .Cleaneds Select itm.CleanDate).Min, 3)
            Dim cleanedsCont = ContainersCleaningManager.CleanedsByDateRange(minDate, maxDate)
            DataHelper.CopyEntityData(Of Api.SQLiteDB.Cleaned, Cleaneds)(.Cleaneds, cleanedsCont, "HashCode")
          Else
            DBLog.Info(StrDup(80, "="))
            DBLog.InfoFormat(MobileSyncStrings.LogCopyDataAddData, .Cleaneds.GetType.Name, GetType(Cleaneds).Name)
            DBLog.Info(MobileSyncStrings.LogImpNoData)
          End If
          If .ScanedObjectItems.Count > 0 Then
            Dim maxDateScanItems = Ixtelix.Core.DateExtensions.RoundMiliseconds((From itm In .ScanedObjectItems Select itm.DateEditedMobile).Max, 3)
            Dim minDateScanItems = Ixtelix.Core.DateExtensions.RoundMiliseconds((From itm In .ScanedObjectItems Select itm.DateEditedMobile).Min, 3)
            ' The target query filters by the first item's Creator only, so rows from other
            ' creators are outside the loaded set.
            Dim creatorScanItems = .ScanedObjectItems.Item(0).Creator
            Dim scanedItemsColl = TechnicalDataManager.ScanedObjectItemsByDateAndCreator(minDateScanItems, maxDateScanItems, creatorScanItems)
            DataHelper.CopyEntityData(Of Api.SQLiteDB.ScanedObjectItem, ScanedObjectItems)(.ScanedObjectItems, scanedItemsColl, {"Key"}, pkValues, "TourSort", Nothing)
          Else
            DBLog.Info(StrDup(80, "="))
            DBLog.InfoFormat(MobileSyncStrings.LogCopyDataAddData, .ScanedObjectItems.GetType.Name, GetType(ScanedObjectItems).Name)
            DBLog.Info(MobileSyncStrings.LogImpNoData)
          End If
          If (.ProtocolDetails.Count > 0) Then
            ' Clears the cached scanned items so the query below reloads them, including the ones
            ' just copied, for use in the protocol-detail copy. When the tablet has none, an empty
            ' collection is passed instead.
            TechnicalDataManager.ResetScanedObjectItems(False)
            Dim scanedColl As ScanedObjectItems
            If .ScanedObjectItems.Count > 0 Then
              Dim maxDateScan = Ixtelix.Core.DateExtensions.RoundMiliseconds((From itm In .ScanedObjectItems Select itm.DateEditedMobile).Max, 3)
              Dim minDateScan = Ixtelix.Core.DateExtensions.RoundMiliseconds((From itm In .ScanedObjectItems Select itm.DateEditedMobile).Min, 3)
              Dim creatorScan = .ScanedObjectItems.Item(0).Creator
              scanedColl = TechnicalDataManager.ScanedObjectItemsByDateAndCreator(minDateScan, maxDateScan, creatorScan)
            Else
              scanedColl = New ScanedObjectItems(TechnicalDataManager, True)
            End If
            ' Lists the properties excluded from the check for existing protocol details; they are
            ' stamped from pkValues or set on the main side.
            Dim noCopyProps = GetType(Api.SQLiteDB.ProtocolDetail).GetPropsForCheckIsExists("ProtocolKey", "Sort",
                                                                                "DeviceKey", "CompanyNr",
                                                                                "DateEdited", "UserEdited")
            Dim maxDateProt = Ixtelix.Core.DateExtensions.RoundMiliseconds((From itm In .ProtocolDetails Select itm.LogDate).Max, 3)
            Dim minDateProt = Ixtelix.Core.DateExtensions.RoundMiliseconds((From itm In .ProtocolDetails Select itm.LogDate).Min, 3)
            Dim creatorProt = .ProtocolDetails.Item(0).Creator
            Dim protDetailColl = TechnicalDataManager.ProtocolDetailsByDateAndCreator(minDateProt, maxDateProt, creatorProt)
            DataHelper.CopyEntityData(Of Api.SQLiteDB.ProtocolDetail, ProtocolDetails)(.ProtocolDetails, protDetailColl, noCopyProps, pkValues, "Sort", scanedColl)
            ' If none of the copied details ended up attached to the new protocol, the protocol is
            ' deleted and the key cleared, so no correction tasks are built for it.
            If protocol.ProtocolDetails.Count = 0 Then
              WpfRaiseEventHelper.SafeRaiseEventOnDispatcher(Sub()
                                                               protocol.Delete()
                                                             End Sub)
              protImportKey = Nothing
            End If
          Else
            DBLog.Info(StrDup(80, "="))
            DBLog.InfoFormat(MobileSyncStrings.LogCopyDataAddData, .ProtocolDetails.GetType.Name, GetType(ProtocolDetails).Name)
            DBLog.Info(MobileSyncStrings.LogImpNoData)
          End If
          DBLog.Info(StrDup(80, "="))
          DBLog.Info(MobileSyncStrings.LogCopyDataUpdateContainer)
          ' Only tours with status above zero are used. Each tour and address must already exist
          ' in the main store; load locations are skipped. Only addresses that carry containers
          ' are updated, and only the four listed properties change.
          Dim tourList = (From itm In .Tours Where (itm.Info IsNot Nothing) AndAlso (itm.Info.Status > 0) Select itm).ToList
          For Each tourItm In tourList
            Dim tourOrg = ContainersCleaningManager.Tours.ItemByPk(tourItm.Key)
            If tourOrg Is Nothing Then
              DBLog.WarningFormat(MobileSyncStrings.LogCopyDataTourNotFound, tourItm.ToString)
            Else
              For Each addrItm In tourItm.ToursAdrs
                If addrItm.IsLoadLocation Then
                  DBLog.TraceFormat(MobileSyncStrings.LogCopyDataAddressSkiped, addrItm.ShortInfo)
                Else
                  Dim addrOrg = tourOrg.ToursAdrs.ItemByPk(addrItm.Key)
                  If addrOrg Is Nothing Then
                    DBLog.WarningFormat(MobileSyncStrings.LogCopyDataAddressNotFound, addrItm.ShortInfo)
                  Else
                    If addrItm.ContToAdrTours.Count > 0 Then
                      DBLog.Info(StrDup(80, "-"))
                      DBLog.InfoFormat(MobileSyncStrings.LogCopyDataAddressUpdateCont, addrOrg.ToString)
                      Dim up As New EntityDataUpdater(Of ObservableCollection(Of Api.SQLiteDB.ContToAdrTour), ContToAdrTours)(addrItm.ContToAdrTours, addrOrg.ContToAdrTours, DBLog)
                      up.UpdateMode = UpdateMode.UpdateOnly
                      up.PropNameOfKey = "Key"
                      up.UpdateProperties = {
                      NameOf(Api.ContainersCleaning.ContToAdrTour.ScanId),
                      NameOf(Api.ContainersCleaning.ContToAdrTour.DeputyDate),
                      NameOf(Api.ContainersCleaning.ContToAdrTour.LastEmptying),
                      NameOf(Api.ContainersCleaning.ContToAdrTour.CleanNextTime)
                    }
                      up.UpdateData()
                    End If
                  End If
                End If
              Next
            End If
          Next
          If .CleanedStatistics.Count > 0 Then
            ' Statistics are matched on BarCodeCleanId, and rows missing from the main store are
            ' added; SavedDate is set as the date property for the updater's check.
            Dim statUpdater As New EntityDataUpdater(Of ObservableCollection(Of Api.SQLiteDB.CleanedStatistic), Api.ContainersCleaning.CleanedStatistics)(.CleanedStatistics, ContainersCleaningManager.CleanedStatistics, DBLog)
            statUpdater.UpdateMode = UpdateMode.UpdateAndAdd
            statUpdater.PropNameOfKey = "BarCodeCleanId"
            statUpdater.UpdateProperties = {"ObjectIdMan", "ObjectTypeKey", "BarCodeCleanId", "RfidCleanId", "SavedDate"}
            statUpdater.CheckDatePropName = "SavedDate"
            statUpdater.UpdateData()
          End If
          ' After the commit the tablet database is marked as imported with the current time,
          ' which triggers the double confirmation on any later import of the same file.
          GallanixDataSet.GetInstance.CommitTransaction()
          .DataImported = True
          .DataImportedDate = Now()
          erg = 0
        Catch ex As Exception
          ' Rolls back only when a transaction is open, since the failure may come before
          ' BeginTransaction, then rethrows after logging.
          erg = 4
          If GallanixDataSet.GetInstance.Transaction IsNot Nothing Then
            GallanixDataSet.GetInstance.RollbackTransaction()
          End If
          DBLog.Error(MobileSyncStrings.LogImpRollbackPerformed)
          DBLog.Fatal(ex)
          Throw
        Finally
          ' The end time is skipped for user cancellations but logged for both success and
          ' failure.
          If Not userStop Then
            DBLog.InfoFormat(MobileSyncStrings.LogEndTime, Now())
          End If
          Dim sbDescr As New StringBuilder()
          ' Prefixes the summary with success, canceled or failed. A failure is any non-zero code
          ' not caused by the user stopping the import.
          sbDescr.Append(IIf(erg = 0, MobileSyncStrings.LogSuccesfully, IIf(userStop, MobileSyncStrings.LogCanceled, MobileSyncStrings.LogFailed)))
          sbDescr.Append(": ")
          sbDescr.AppendFormat(MobileSyncStrings.LogImpDeviceInfoAfter, Me.Device.DeviceName)
          sbDescr.AppendLine()
          sbDescr.AppendFormat(MobileSyncStrings.LogImpFilePath, DbFilePath)
          DBLog.Info(sbDescr.ToString)
          Dim protName As String = DBLogger.AddDateToProtName(String.Format(MobileSyncStrings.LogProtTitleTransferSpecific, "Import", Me.Device.DeviceName))
          ' A separate log protocol is saved on every run that reached the inner Try, including
          ' cancellations and failures.
          DBLog.SaveProtocol(sbDescr.ToString, protName)
          ' Runs after commit or rollback alike: removes duplicate scan ids, builds correction
          ' tasks for a kept protocol, then resets cached collections so later reads reload from
          ' the store.
          ContainersCleaningManager.DeleteDuplicateScanIds()
          If protImportKey <> Guid.Empty Then
            UpdateErrTasks(protImportKey)
          End If
          ContainersCleaningManager.ResetCleaneds()
          ContainersCleaningManager.ResetCleanedStatistics()
          TechnicalDataManager.ResetMobileProtocols()
          TechnicalDataManager.ResetProtocolDetails()
          TechnicalDataManager.ResetScanedObjectItems(True)
          ContainersCleaningManager.ResetCollections(True)
          TechnicalDataManager.ResetCollections(True)
        End Try
      End With
    End Using
    Finally
      SqLiteDbManager.DestroyInstance()
    End Try
    ' Reached only after a successful import, because early returns and rethrown exceptions leave
    ' the method before this point.
    GC.Collect()
    GC.WaitForPendingFinalizers()
    GC.Collect()
    Return erg
  End Function

  ''' <summary>
  ''' Builds correction tasks from the details recorded under the given import protocol.
  ''' </summary>
  Private Sub UpdateErrTasks(protocolKey As Guid)
    Dim errTasksCreator As New ErrorCorrectionTasksManager(Me.TechnicalDataManager)
    errTasksCreator.CreateCorrectionTasks(protocolKey)
  End Sub


  ''' <summary>
  ''' Returns Nothing for a blank name; otherwise returns the first device whose name matches with a
  ''' case-insensitive current-culture comparison.
  ''' </summary>
  Private Function GetDevice(name As String) As Device
    If String.IsNullOrWhiteSpace(name) Then
      Return Nothing
    End If
    Return (From itm In TechnicalDataManager.Devices Where String.Equals(itm.DeviceName, name, StringComparison.CurrentCultureIgnoreCase)).FirstOrDefault
  End Function

  ''' <summary>
  ''' Registers the progress reporter before Import starts on a pool thread; exceptions from Import
  ''' surface when the returned task is awaited.
  ''' </summary>
  Public Async Function ImportAsync(progress As IProgress(Of ProgressInfo)) As Task(Of Integer)
    SetProgress(progress)
    Return Await Task.Run(AddressOf Import)
  End Function

#End Region

End Class
