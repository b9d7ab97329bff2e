' Keeps a tree of local folders for monitored devices and a list of .db3 sync files, and moves
' those files between the local tree, connected portable drives and the archive records of the
' technical-data manager. The constructor builds the folder tree once from the root path. GetFiles
' fills the shared file list, LoadHistory adds archived entries to a given list, and FilterFiles
' narrows a view to the selected folder. Import runs per device as copy from device, import,
' archive and delete of the local copy. Export runs an emptiness check, file creation, copy to
' device and local delete, then one retry pass for failed copies, reporting through two optional
' progress sinks and a shared logger.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.IO
Imports System.Threading
Imports Api.Common
Imports Api.ContainersCleaning
Imports Api.SQLiteDB
Imports Api.TechnicalData
Imports ExternalDriveLib
Imports Ixtelix.Core.Logging
Imports Ixtelix.Tasks

Public Class MobileMonitorManager

#Region "Sonstige Konstanten und Membervariablen"

    ''' <summary>
    ''' Device-relative folder paths, tried in a fixed order together with three more literal paths
    ''' by TryFindMobileFolder and DiagnosticEnumerateAllDrives. Each is appended directly to the
    ''' drive's root_name, so it begins with a slash.
    ''' </summary>
    Friend Const InsideMobilePath As String = "/Phone/Documents/SQLite"
    Friend Const InsideMobilePathAndroid As String = "/Internal shared storage/Documents/SQLite"

    ''' <summary>
    ''' Shared across instances and overwritten by every constructor call, so RootDirPath and every
    ''' FileInfoExt built here use the root of the most recently created manager.
    ''' </summary>
    Private Shared _rootDirPath As String
    ''' <summary>
    ''' Shared logger taken from SimpleLogger.Log in the constructor. It stays Nothing until the
    ''' first instance is created, so the shared Log property and every method that logs depend on
    ''' construction having run.
    ''' </summary>
    Private Shared WithEvents _log As SimpleLogger
    ''' <summary>
    ''' Single list that GetFiles, the import and export loops and the delete methods add to or
    ''' remove from. ReadOnly keeps the same collection instance for the manager's lifetime, so
    ''' ResetData clears it instead of replacing it.
    ''' </summary>
    Private ReadOnly _fileListInternal As ObservableCollection(Of FileInfoExt)
    Private ReadOnly _rootDir As DirectoryInfoExt
    'Der Pfad zu den allgemeinen Programmdaten.
    Private ReadOnly _CommonAppDataDir As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Ixtelix", "Gallanix")
    ''' <summary>
    ''' Optional step-progress sink used by Report. When it is Nothing, Report sends nothing and
    ''' also logs nothing.
    ''' </summary>
    Private progress As IProgress(Of MobileProgressInfo)
    ''' <summary>
    ''' Optional detail-progress sink, passed unchanged to the import and export managers.
    ''' </summary>
    Private progressInfo As IProgress(Of ProgressInfo)
    Private _App As Application

#End Region

#Region "Konstruktoren"

    ''' <summary>
    ''' Also throws ArgumentNullException when rootDirPath is Nothing, empty or names a folder that
    ''' does not exist, because Directory.Exists returns False in each of these cases. The folder
    ''' tree is read only here, so device folders created later do not appear in RootDir.
    ''' </summary>
    Public Sub New(app As Application, rootDirPath As String, progress As IProgress(Of MobileProgressInfo), progressInfo As IProgress(Of ProgressInfo))
        If app Is Nothing Then
            Throw New ArgumentNullException(NameOf(app))
        End If

        If Not Directory.Exists(rootDirPath) Then
            Throw New ArgumentNullException(NameOf(rootDirPath))
        End If

        ' _App must be set before GetFolders runs, because the device list comes through
        ' TechDataMngr, which reads App.
        _App = app
        _rootDirPath = rootDirPath
        _fileListInternal = New ObservableCollection(Of FileInfoExt)
        Dim root As DirectoryInfo = New DirectoryInfo(rootDirPath)
        ' Starts at level 1 with an empty device name, so the root's direct children are the
        ' candidate device folders.
        Dim dirs As ObservableCollection(Of DirectoryInfoExt) = GetFolders(root, "", 1, TechDataMngr.Devices)
        _rootDir = New DirectoryInfoExt(root, DirType.Root, dirs, "")

        Me.progress = progress
        Me.progressInfo = progressInfo

        ' Logger wird mit globalem Datenpfad instanziiert.
        _log = SimpleLogger.Log
        Log.WriteLogLevel = LogLevel.All
        ' Logs go to a MobileMonitorLogs folder under the common application-data path. DeleteLog
        ' removes the previous log each time a manager is created.
        Log.Path = Path.Combine(_CommonAppDataDir, "MobileMonitorLogs")
        Log.FileName = SimpleLoggerBase.CreateFileName("MobileMonitorLog", False, False)
        Log.DeleteLog()
    End Sub

#End Region

#Region "Properties"

    Private ReadOnly Property App As Application
        Get
            Return _App
        End Get
    End Property

    Friend Shared ReadOnly Property RootDirPath As String
        Get
            Return _rootDirPath
        End Get
    End Property

    Private ReadOnly Property TechDataMngr As TechnicalDataManager
        Get
            Return App.TechnicalDataManager
        End Get
    End Property

    Friend ReadOnly Property FileListInternal As ObservableCollection(Of FileInfoExt)
        Get
            Return _fileListInternal
        End Get
    End Property

    ''' <summary>
    ''' Read from the drive_root singleton on every access and never stored here, so each lookup
    ''' sees the drives connected at that moment.
    ''' </summary>
    Private Shared ReadOnly Property Drives As IReadOnlyList(Of interfaces.IDrive)
        Get
            Return drive_root.inst.drives
        End Get
    End Property

    Friend ReadOnly Property RootDir As DirectoryInfoExt
        Get
            Return _rootDir
        End Get
    End Property

    Public Shared ReadOnly Property Log As SimpleLogger
        Get
            Return _log
        End Get
    End Property

#End Region

#Region "Funktionen"

    ''' <summary>
    ''' Combines the user's temp path with the temp root folder name from DeviceExtension. No folder
    ''' is created here.
    ''' </summary>
    Friend Shared Function GetRootTemp() As String
        Return Path.Combine(Path.GetTempPath(), DeviceExtension.TempRootFolderName)
    End Function

    ''' <summary>
    ''' Builds the DirectoryInfoExt tree recursively. At level 1 a folder is kept only when its name
    ''' equals, case-sensitively, the DeviceName of a device with ActivateMonitoring set; all other
    ''' level-1 folders are dropped with their whole subtree. Below that, every folder is kept as
    ''' DirType.Folder and tagged with the device name passed down. Example: root\PhoneA\Input with
    ''' PhoneA monitored gives a Device node PhoneA whose children are Input plus an extra archive
    ''' node, while an unmonitored root\Old gives nothing.
    ''' </summary>
    Friend Function GetFolders(dir As DirectoryInfo, deviceName As String, level As Integer, devices As Devices) As ObservableCollection(Of DirectoryInfoExt)
        If dir Is Nothing Then
            Throw New ArgumentNullException(NameOf(dir))
        End If

        Dim dirList = New ObservableCollection(Of DirectoryInfoExt)
        Dim dirs As DirectoryInfo() = dir.GetDirectories()
        For i = 0 To dirs.Length - 1
            Dim dr As DirectoryInfo = dirs(i)
            If level = 1 Then
                Dim currentDevice = devices.FirstOrDefault(Function(dev) dev.ActivateMonitoring AndAlso String.Equals(dev.DeviceName, dr.Name))
                If currentDevice IsNot Nothing Then
                    Dim sublist = GetFolders(dr, dr.Name, level + 1, devices)
                    Dim dirInfoExt = New DirectoryInfoExt(dr, DirType.Device, sublist, dr.Name)
                    ' A device node counts as connected when some drive's friendly_name equals the
                    ' folder name. UpdateDevicesContection recomputes this flag later.
                    Dim drive = Drives.FirstOrDefault(Function(drv) drv.friendly_name = dr.Name)
                    If (drive IsNot Nothing) Then
                        dirInfoExt.IsDevConected = True
                    End If

                    dirList.Add(dirInfoExt)
                    ' The archive node is built from a name only, with no DirectoryInfo. It is
                    ' appended to sublist after the real subfolders have been read.
                    sublist.Add(New DirectoryInfoExt(DeviceExtension.ArchiveFolderName, DirType.Folder, New ObservableCollection(Of DirectoryInfoExt), dr.Name))
                End If
                Continue For
            End If

            ' At level 2 and deeper, every folder is kept and recursion continues with no depth
            ' limit.
            Dim subResult = GetFolders(dr, deviceName, level + 1, devices)
            dirList.Add(New DirectoryInfoExt(dr, DirType.Folder, subResult, deviceName))
        Next i

        Return dirList
    End Function

    ''' <summary>
    ''' Recursively adds a FileInfoExt for each .db3 file in dir and all its subfolders. It never
    ''' clears FileListInternal, so calling it twice without ResetData adds every file a second
    ''' time. Exceptions from GetFiles or GetDirectories, for example on an inaccessible folder, are
    ''' not caught and end the scan.
    ''' </summary>
    Friend Sub GetFiles(dir As DirectoryInfo, level As Integer)
        If dir Is Nothing Then
            Throw New ArgumentNullException(NameOf(dir))
        End If

        For Each file As FileInfo In dir.GetFiles("*.db3", SearchOption.TopDirectoryOnly)
            ' The "*.db3" pattern also matches longer extensions such as ".db3x", and this ordinal
            ' comparison then drops them. It also drops "A.DB3", because String.Equals is
            ' case-sensitive.
            If Not String.Equals(file.Extension, ".db3") Then
                Continue For
            End If

            Dim fileInfoExt = New FileInfoExt(file, RootDirPath)
            ' GetFileDetails stores its own errors on the entry, so one unreadable database does
            ' not stop the scan.
            GetFileDetails(fileInfoExt)
            FileListInternal.Add(fileInfoExt)
        Next file

        Dim subDirs As DirectoryInfo() = dir.GetDirectories()
        For i = 0 To subDirs.Length - 1
            Dim subDir As DirectoryInfo = subDirs(i)
            GetFiles(subDir, level + 1)
        Next i
    End Sub

    ''' <summary>
    ''' Fills ImportedDate, DeviceName and Status by opening the file as an SQLite database. Files
    ''' inside the output folder are Restored when the name contains the restored label and Created
    ''' otherwise. Anywhere else, the database's DataImported flag gives Imported or New. Any
    ''' exception while opening or reading is stored as ErrorText, and the remaining fields keep
    ''' their values.
    ''' </summary>
    Private Sub GetFileDetails(fileInfoExt As FileInfoExt)
        If fileInfoExt Is Nothing Then
            Throw New ArgumentNullException(NameOf(fileInfoExt))
        End If

        If Not String.Equals(fileInfoExt.FileInfo.Extension, ".db3") OrElse Not File.Exists(fileInfoExt.FileInfo.FullName) Then
            Return
        End If

        Try
            Using db = New SQLiteDB.SQLiteDb(fileInfoExt.FileInfo.FullName)
                fileInfoExt.ImportedDate = db.DataImportedDate

                ' An empty device name sets the error text, but the status below is still
                ' assigned.
                If (String.IsNullOrWhiteSpace(db.DeviceName)) Then
                    fileInfoExt.ErrorText = MobileSyncStrings.ErrorText
                Else
                    fileInfoExt.DeviceName = db.DeviceName
                End If

                ' Path.GetFileName of DirectoryName yields only the immediate parent folder's
                ' name. So ...\PhoneA\<output folder>\x.db3 matches, while a file one folder
                ' deeper does not.
                If (Path.GetFileName(fileInfoExt.FileInfo.DirectoryName) = DeviceExtension.OutputFolderName) Then
                    If (fileInfoExt.FileInfo.Name.IndexOf(FileInfoExt.RestoredFileLable) > -1) Then
                        fileInfoExt.Status = FileStatus.Restored
                    Else
                        fileInfoExt.Status = FileStatus.Created
                    End If
                Else
                    If (db.DataImported) Then
                        fileInfoExt.Status = FileStatus.Imported
                    Else
                        fileInfoExt.Status = FileStatus.New
                    End If
                End If
            End Using
        Catch ex As Exception
            fileInfoExt.ErrorText = ex.Message
        End Try

    End Sub

    ''' <summary>
    ''' Appends one Archive entry per stored archive record for dir's device, labelled with dir's
    ''' folder name. The list is not cleared first, and dir must not be Nothing.
    ''' </summary>
    Friend Sub LoadHistory(dir As DirectoryInfoExt, fileList As ObservableCollection(Of FileInfoExt))
        Dim devDatas As IEnumerable(Of DeviceData) = TechDataMngr.DeviceDatas.FindDevices(dir.DeviceName)
        For Each dev In devDatas
            Dim dataCleanBrowserItemExt = New FileInfoExt(dev, dir.DirName, FileStatus.Archive)
            fileList.Add(dataCleanBrowserItemExt)
        Next dev
    End Sub

    ''' <summary>
    ''' Predicate for a filtered list view; obj is expected to be a FileInfoExt. With no selection,
    ''' or with the root selected, only non-history files pass. Otherwise matching is by substring:
    ''' a history entry needs DirName and DeviceName to contain the selected ones, and a local file
    ''' needs its folder path to contain the selected DirName and its grandparent path to contain
    ''' the device name. Example: with Input of PhoneA selected, root\PhoneA\Input\a.db3 passes,
    ''' because its path contains "Input" and root\PhoneA contains "PhoneA".
    ''' </summary>
    Friend Function FilterFiles(selectedDir As DirectoryInfoExt, obj As Object) As Boolean
        Dim file = TryCast(obj, FileInfoExt)

        If selectedDir Is Nothing Then
            Return Not file.IsHistory
        End If

        If selectedDir.DirType = DirType.Root Then
            Return Not file.IsHistory
        End If

        If file.IsHistory Then
            Return file.DirName.IndexOf(selectedDir.DirName) > -1 AndAlso file.DeviceName.IndexOf(selectedDir.DeviceName) > -1
        End If

        Return file.FileInfo.DirectoryName.IndexOf(selectedDir.DirName) > -1 AndAlso Directory.GetParent(file.FileInfo.Directory.FullName).ToString().IndexOf(selectedDir.DeviceName) > -1
    End Function

    ''' <summary>
    ''' Searches only two depths: the device nodes and their direct children, so deeper folders are
    ''' never returned. Device names must match exactly, folder names match by substring, and the
    ''' first hit wins. Returns RootDir when dirName equals the root's name, and Nothing when
    ''' nothing matches.
    ''' </summary>
    Friend Function FindDirectory(deviceName As String, dirName As String) As DirectoryInfoExt
        If String.Equals(dirName, RootDir.DirName) Then
            Return RootDir
        End If

        Dim dir As DirectoryInfoExt = RootDir.SubDirs.FirstOrDefault(Function(itm) String.Equals(itm.DeviceName, deviceName) AndAlso itm.DirName.IndexOf(dirName) > -1)
        If dir IsNot Nothing Then
            Return dir
        End If

        For Each dir1st In RootDir.SubDirs
            dir = dir1st.SubDirs.FirstOrDefault(Function(itm) String.Equals(itm.DeviceName, deviceName) AndAlso itm.DirName.IndexOf(dirName) > -1)
            If dir IsNot Nothing Then
                Return dir
            End If
        Next

        Return dir
    End Function

    ''' <summary>
    ''' Same search as the other overload, keyed by the DeviceName and DirName of an existing entry.
    ''' It has the same two-depth limit and returns Nothing when nothing matches.
    ''' </summary>
    Friend Function FindDirectory(dirInfoExt As DirectoryInfoExt) As DirectoryInfoExt
        If String.Equals(dirInfoExt.DirName, RootDir.DirName) Then
            Return RootDir
        End If

        Dim dir As DirectoryInfoExt = RootDir.SubDirs.FirstOrDefault(Function(itm) String.Equals(itm.DeviceName, dirInfoExt.DeviceName) AndAlso itm.DirName.IndexOf(dirInfoExt.DirName) > -1)
        If dir IsNot Nothing Then
            Return dir
        End If

        For Each dir1st In RootDir.SubDirs
            dir = dir1st.SubDirs.FirstOrDefault(Function(itm) String.Equals(itm.DeviceName, dirInfoExt.DeviceName) AndAlso itm.DirName.IndexOf(dirInfoExt.DirName) > -1)
            If dir IsNot Nothing Then
                Return dir
            End If
        Next

        Return dir
    End Function

    ''' <summary>
    ''' Clears IsLoaded on each device's archive node and empties the file list, so a following
    ''' GetFiles starts from an empty list. Only the direct children of device nodes are checked by
    ''' name.
    ''' </summary>
    Friend Sub ResetData()
        For Each dirItm In RootDir.SubDirs
            Dim innerDirs = dirItm.SubDirs.Where(Function(itm) String.Equals(itm.DirName, DeviceExtension.ArchiveFolderName))
            For Each innerDir In innerDirs
                innerDir.IsLoaded = False
            Next
        Next

        FileListInternal.Clear()

    End Sub

    Friend Sub CleanUpСompleted()
        ' ToList takes a snapshot first, because removing items while enumerating the live Where
        ' query over the same collection would throw.
        Dim completed = FileListInternal.Where(Function(file) file.Status = FileStatus.Сompleted).ToList()
        For Each compl In completed
            FileListInternal.Remove(compl)
        Next
    End Sub

    ''' <summary>
    ''' Casts every selected item. An item that is not a FileInfoExt raises InvalidCastException,
    ''' and no partial list is returned.
    ''' </summary>
    Friend Function GetListOfFileInfoExt(selectedFiles As IList) As List(Of FileInfoExt)
        Dim result = New List(Of FileInfoExt)
        For Each selItem In selectedFiles
            result.Add(CType(selItem, FileInfoExt))
        Next selItem
        Return result
    End Function

    ''' <summary>
    ''' For history entries, removes the archive record found by file name, and saves the record set
    ''' even when no record was found. For other entries, deletes the local file. Returns True on
    ''' success and never False, because any failure is rethrown wrapped in
    ''' InvalidOperationException. leaveInListView True keeps the entry in FileListInternal so loops
    ''' can still show its final status.
    ''' </summary>
    Public Function DeleteFile(file As FileInfoExt, Optional leaveInListView As Boolean = False) As Boolean
        If file Is Nothing Then
            Throw New ArgumentNullException(NameOf(file))
        End If

        Try
            If file.IsHistory Then
                Dim dt As DeviceData = TechDataMngr.DeviceDatas.Find(file.FileName)

                If dt IsNot Nothing Then
                    dt.Delete()
                End If

                TechDataMngr.DeviceDatas.Save()
            Else
                ' FileInfo.Delete does not throw when the file is already gone, so a missing file
                ' still counts as deleted.
                file.FileInfo.Delete()
            End If

            If Not leaveInListView Then FileListInternal.Remove(file)

            Return True
        Catch ex As Exception
            Throw New InvalidOperationException("Es ist ein Fehler in der Funktion DeleteFile aufgetreten.", ex)
        End Try
    End Function

    ''' <summary>
    ''' Probes each candidate path on the drive in list order and returns the first folder that
    ''' parse_folder yields. A path that throws is logged at trace level, and the next one is tried.
    ''' Returns Nothing for a missing drive or when all five paths fail. Because the first hit wins,
    ''' the list order decides which folder is used when a device exposes more than one.
    ''' </summary>
    Private Function TryFindMobileFolder(drive As interfaces.IDrive) As interfaces.IFolder
        If drive Is Nothing Then
            Return Nothing
        End If

        Dim possiblePaths As New List(Of String) From {
        InsideMobilePath,
        InsideMobilePathAndroid,
        "/storage/emulated/0/Documents/SQLite",
        "/Documents/SQLite",
        "/sdcard/Documents/SQLite"}

        For Each relativePath In possiblePaths
            Try
                Dim folder = drive.parse_folder(drive.root_name & relativePath)
                If folder IsNot Nothing Then
                    Log.InfoFormat("Found mobile folder at: {0}", relativePath)
                    Return folder
                End If
            Catch ex As Exception
                Log.TraceFormat("Path not accessible: {0}", relativePath)
            End Try
        Next

        Log.ErrorFormat("Could not find mobile folder for drive '{0}' (tried {1} variations)", drive.friendly_name, possiblePaths.Count)
        Return Nothing
    End Function

    ''' <summary>
    ''' Logs every drive's name, root, portability and type, each in its own Try so one failing
    ''' property does not hide the rest. It then probes the same five paths as TryFindMobileFolder
    ''' and logs the file count of each folder found. It only logs, and errors never leave the
    ''' method.
    ''' </summary>
    Friend Sub DiagnosticEnumerateAllDrives()
        Try
            Log.Info("=== DIAGNOSTIC: Enumerating all connected drives ===")
            Log.InfoFormat("Total drives found: {0}", Drives.Count)

            For i As Integer = 0 To Drives.Count - 1
                Dim drive = Drives(i)
                Log.InfoFormat("--- Drive #{0} ---", i + 1)

                ' Log basic properties
                Try
                    Log.InfoFormat("  Friendly Name: {0}", If(drive.friendly_name, "(null)"))
                Catch ex As Exception
                    Log.ErrorFormat("  Friendly Name: ERROR - {0}", ex.Message)
                End Try

                Try
                    Log.InfoFormat("  Root Name: {0}", If(drive.root_name, "(null)"))
                Catch ex As Exception
                    Log.ErrorFormat("  Root Name: ERROR - {0}", ex.Message)
                End Try

                Try
                    Log.InfoFormat("  Is Portable: {0}", interfaces.drive_type_os.is_portable(drive.type))
                Catch ex As Exception
                    Log.ErrorFormat("  Is Portable: ERROR - {0}", ex.Message)
                End Try

                Try
                    Log.InfoFormat("  Type Description: {0}", If(drive.type.ToString(), "(null)"))
                Catch ex As Exception
                    Log.ErrorFormat("  Type Description: ERROR - {0}", ex.Message)
                End Try

                ' Try to list root folder contents
                Dim possiblePaths As New List(Of String) From {
                    InsideMobilePath,
                    InsideMobilePathAndroid,
                    "/storage/emulated/0/Documents/SQLite",
                    "/Documents/SQLite",
                    "/sdcard/Documents/SQLite"}

                For Each relativePath In possiblePaths
                    Try
                        Dim folder = drive.parse_folder(drive.root_name & relativePath)
                        If folder IsNot Nothing Then
                            Log.InfoFormat(" Found folder: {0} (Files: {1})", relativePath, folder.files.Count())
                        End If
                    Catch ex As Exception
                        Log.TraceFormat(" Path not found: {0}", relativePath)
                    End Try
                Next
            Next

            Log.Info("=== END DIAGNOSTIC ===")
        Catch ex As Exception
            Log.Error("Error in DiagnosticEnumerateAllDrives", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Resets IsDevConected on every Device entry in dirs, then sets it again for entries whose
    ''' DirName equals a drive's friendly_name. Only the given level is scanned, not subfolders, and
    ''' non-device entries are untouched. When at least one device entry exists, it also writes the
    ''' full drive diagnostics to the log on every call.
    ''' </summary>
    Friend Sub UpdateDevicesContection(dirs As ObservableCollection(Of DirectoryInfoExt))
        'Entfernt immer die verbindung zum Laufwerk. Wenn Laufwerk verbunden ist, wird wieder eine Verbindung gesetzt.
        Dim devices = dirs.Where(Function(tmp) tmp.DirType = DirType.Device).ToList()
        devices.ForEach(Sub(itm) itm.IsDevConected = False)

        ' Log diagnostic info
        If devices.Count > 0 Then
            Log.TraceFormat("UpdateDevicesContection: Checking {0} configured devices against {1} connected drives", devices.Count, Drives.Count)
            DiagnosticEnumerateAllDrives()
        End If

        For Each dev In devices
            Dim extDrive = Drives.FirstOrDefault(Function(drv) drv.friendly_name = dev.DirName)
            If extDrive IsNot Nothing Then
                dev.IsDevConected = True
                Log.InfoFormat("Device '{0}' found and connected", dev.DirName)
            Else
                Log.TraceFormat("Device '{0}' not found in connected drives", dev.DirName)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns True only when a portable drive with the device's name exists, a mobile folder is
    ''' found on it, and that folder holds no files. A missing argument, drive or folder also
    ''' returns False, so StartExportAllAsync treats an unreachable device the same as one that
    ''' still holds files.
    ''' </summary>
    Friend Function IsDeviceEmpty(device As DirectoryInfoExt) As Boolean
        If device Is Nothing Then Return False

        Dim itm = Drives.FirstOrDefault(Function(dr) dr.friendly_name = device.DeviceName AndAlso interfaces.drive_type_os.is_portable(dr.type))
        If itm Is Nothing Then Return False

        Dim dirMob = TryFindMobileFolder(itm)
        If dirMob Is Nothing Then Return False

        ' Log file count for debugging
        Log.TraceFormat("Device '{0}' folder file count: {1}", device.DeviceName, dirMob.files.Count())

        ' Check if folder exists and is empty
        Return dirMob.files.Count() = 0
    End Function

    ''' <summary>
    ''' Copies one device file into dir's input folder, creating the folder if needed, and then
    ''' deletes the file on the device. When copy_sync throws, the local result decides the outcome:
    ''' a size different from the source raises InvalidOperationException, an equal size counts as
    ''' success, and no local file returns Nothing. Example: a 4096-byte source with a 2048-byte
    ''' local file throws, while 4096 and 4096 continues. A failed delete on the device is only
    ''' logged, so the copy is still returned with status New.
    ''' </summary>
    Friend Function CopyFromDevice(dir As DirectoryInfoExt, fileToCopy As interfaces.IFile) As FileInfoExt
        If dir Is Nothing OrElse fileToCopy Is Nothing Then
            Return Nothing
        End If

        Dim dirPath = dir.GetPathToInput()
        If String.IsNullOrWhiteSpace(dirPath) Then
            Return Nothing
        End If

        Directory.CreateDirectory(dirPath)
        Log.TraceFormat("Zielpfad: {0}", dirPath)
        Dim destFilePath = Path.Combine(dirPath, fileToCopy.name)

        Dim resultFile As FileInfo = Nothing
        Log.TraceFormat("Starte kopiervorgang der Datei ""{0}""...", fileToCopy.name)
        Try
            ' The value 100 is passed in the same position where CopyToDeviceAsync passes
            ' maxRetryFirstTime.
            fileToCopy.copy_sync(dirPath, 100)
        Catch ex As Exception
            If File.Exists(destFilePath) Then
                resultFile = New FileInfo(destFilePath)
                If resultFile IsNot Nothing AndAlso resultFile.Length <> fileToCopy.size Then
                    Log.ErrorFormat("Datei ""{0}"" konnte nicht kopiert werden. Grösse Quelle: {1} <> Ziel: {2}", fileToCopy.name, resultFile.Length, fileToCopy.size)
                    Throw New InvalidOperationException(String.Format("Fehler beim Kopieren der Mobiledatei: {0}", fileToCopy.name), ex)
                Else
                    Log.InfoFormat("Datei ""{0}"" wurde erfolgreich kopiert. Grösse Quelle: {1} <> Ziel: {2}", fileToCopy.name, resultFile.Length, fileToCopy.size)
                End If
            End If

        End Try

        ' Success is judged only by the target file existing, whether or not copy_sync threw.
        If Not File.Exists(destFilePath) Then
            Log.TraceFormat("Datei ""{0}"" konnte nicht kopiert werden.", fileToCopy.name)
            Return Nothing
        Else
            Log.Trace("Datei wurde erfolgreich kopiert.")

            Try
                Log.Trace("Lösche Datei auf Mobile...")
                fileToCopy.delete_sync()
                Log.Trace("Datei wurde erfolgreich gelöscht.")
            Catch ex As Exception
                Log.Fatal("Datei konnte auf Mobile nicht gelöscht werden.", ex)
            End Try

            If resultFile Is Nothing Then
                resultFile = New FileInfo(destFilePath)
            End If
            Return New FileInfoExt(dir.DeviceName, resultFile, FileStatus.New, RootDirPath)
        End If

    End Function

    ''' <summary>
    ''' Fetches one file from the device named by dir. It finds the drive by friendly_name, locates
    ''' the mobile folder and takes only its first file, so a device holding several files needs
    ''' several runs. No files, or a failed copy, reports a Step1 failure and returns Nothing. Every
    ''' exception inside the Try is wrapped in InvalidOperationException. Here the drive is not
    ''' required to be portable.
    ''' </summary>
    Friend Function CopyFromDevice(dir As DirectoryInfoExt) As FileInfoExt
        If dir Is Nothing Then
            Throw New ArgumentException(MobileSyncStrings.ErrDirectoryNotFound)
        End If

        Try
            Dim drive = Drives.FirstOrDefault(Function(itm) itm.friendly_name = dir.DeviceName)
            If drive Is Nothing Then
                Throw New InvalidOperationException(MobileSyncStrings.ErrExternalDriveNotFound)
            End If

            Dim d = TryFindMobileFolder(drive)
            If d Is Nothing Then
                Throw New InvalidOperationException(MobileSyncStrings.ErrDestFolderNotFound)
            End If

            Dim mobileFile As interfaces.IFile = d.files.ElementAtOrDefault(0)
            If mobileFile Is Nothing Then
                Report(MobileStep.Step1, ProgressImage.Fail, String.Format(MobileSyncStrings.MsgNoFilesOnDevice, dir.DeviceName), "", dir.DeviceName)
                Return Nothing
            End If

            ' Compares only the top-level files of dir.DirInfo, by exact name. A match throws, so
            ' an existing local file of the same name is never overwritten.
            Dim filesCount = dir.DirInfo.GetFiles().Where(Function(file) file.Name = mobileFile.name).Count()
            If filesCount > 0 Then
                Throw New Exception(MobileSyncStrings.ErrFileExists)
            End If

            Dim resultFile As FileInfoExt = CopyFromDevice(dir, mobileFile)

            If resultFile Is Nothing Then
                Report(MobileStep.Step1, ProgressImage.Fail, MobileSyncStrings.ErrCopyFromDev, "", dir.DeviceName)
                Return Nothing
            Else
                Report(MobileStep.Step1, ProgressImage.Done, String.Format(MobileSyncStrings.MsgSuccessCopyFromDev, mobileFile.name), "", dir.DeviceName)
                Return resultFile
            End If

        Catch ex As Exception
            Throw New InvalidOperationException("Es ist ein Fehler in der Funktion CopyFromDevice aufgetreten.", ex)
        End Try
    End Function

    ''' <summary>
    ''' The archive record is saved before the file bytes are written and removed again when this
    ''' returns False. Only an IOException gets one retry after a further 100 ms; any other failure
    ''' returns False at once. Callers treat False as keeping the local file. The device must not be
    ''' Nothing, because device.Key is read without a check.
    ''' </summary>
    Friend Function Archivate(selectedFile As FileInfoExt, device As Device) As Boolean
        If selectedFile Is Nothing Then
            Throw New ArgumentNullException(NameOf(selectedFile))
        End If

        ' The new record is saved with its metadata before the bytes are read, so the failure
        ' paths below delete it and save the set again.
        Dim deviceDatas As DeviceData = TechDataMngr.DeviceDatas.AddNew()
        deviceDatas.DeviceKey = device.Key
        deviceDatas.FileName = selectedFile.FileName
        deviceDatas.FileCreationDate = selectedFile.FileCreationTime
        deviceDatas.FileEditedDate = selectedFile.FileLastWriteTime

        If selectedFile.FileInfo IsNot Nothing Then
            ' CInt raises OverflowException for a file larger than Int32.MaxValue bytes. This
            ' happens before the Try, so the exception leaves the method instead of returning
            ' False.
            deviceDatas.FileSize = CInt(selectedFile.FileInfo.Length)
        End If

        deviceDatas.FileType = selectedFile.Type
        deviceDatas.ImportDate = selectedFile.ImportedDate
        deviceDatas.ArchiveDate = DateTime.Now
        deviceDatas.Save()

        Try
            ' Add small delay to handle potential file locking
            Thread.Sleep(50)
            ' The whole file is read into memory and handed to the record in a single call.
            deviceDatas.FileDataWrite(File.ReadAllBytes(selectedFile.FileInfo.FullName))
        Catch ioEx As IOException
            ' File might be locked, retry after a short delay
            Try
                Thread.Sleep(100)
                deviceDatas.FileDataWrite(File.ReadAllBytes(selectedFile.FileInfo.FullName))
            Catch ex2 As Exception
                ' If retry fails, don't delete the file
                deviceDatas.Delete()
                TechDataMngr.DeviceDatas.Save()
                Return False
            End Try
        Catch ex As Exception
            ' Don't delete if write failed
            deviceDatas.Delete()
            TechDataMngr.DeviceDatas.Save()
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Sends one step update when a sink exists and traces any non-empty text; with no sink,
    ''' nothing is sent or logged. Omitted arguments default to step None, image Wait and empty
    ''' texts, so Report(btmTxt:=x) sends an update that carries only the bottom text.
    ''' </summary>
    Private Sub Report(Optional mobStep As MobileStep = MobileStep.None, Optional img As ProgressImage = ProgressImage.Wait, Optional txt As String = "", Optional btmTxt As String = "", Optional devName As String = "")
        If progress IsNot Nothing Then
            progress.Report(New MobileProgressInfo(mobStep, img, txt, btmTxt, devName))

            If Not String.IsNullOrWhiteSpace(txt) Then
                Log.Trace(txt)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs the blocking copy_sync on a thread-pool task so the caller is not blocked. With
    ''' checkCount True, the destination folder must afterwards hold at least one file, whichever
    ''' file it is, or an exception is thrown. A Nothing srcFile returns at once.
    ''' </summary>
    Friend Async Function CopyToDeviceAsync(srcFile As interfaces.IFile, dstPath As String, Optional maxRetryFirstTime As Integer = 100, Optional checkCount As Boolean = True) As Task
        If srcFile Is Nothing Then
            Return
        End If

        Await Task.Run(Sub() srcFile.copy_sync(dstPath, maxRetryFirstTime))

        If checkCount AndAlso drive_root.inst.try_parse_folder(dstPath).files.Count() = 0 Then
            Throw New Exception(MobileSyncStrings.ErrFileNotCopied)
        End If
    End Function

    ''' <summary>
    ''' Copies a local file to its device's mobile folder and returns a CopyToDev code for expected
    ''' failures instead of throwing. No portable drive, no folder, an unparsable source, or an
    ''' empty folder after the copy each report a Step2 failure. A folder that already holds files
    ''' returns CheckOtherFiles without a report, before anything is copied. Unexpected exceptions
    ''' are wrapped in InvalidOperationException.
    ''' </summary>
    Friend Async Function CopyToDeviceAsync(selFile As FileInfoExt, Optional maxRetryFirstTime As Integer = 100) As Task(Of Integer)
        If selFile Is Nothing Then
            Throw New ArgumentException(MobileSyncStrings.ErrFileNotFound)
        End If

        Try
            Log.Trace("Start CopyToDeviceAsync.")

            Dim drive = Drives.FirstOrDefault(Function(itm) itm.friendly_name = selFile.DeviceName AndAlso interfaces.drive_type_os.is_portable(itm.type))
            If drive Is Nothing Then
                Log.Trace(MobileSyncStrings.ErrExternalDriveNotFound)
                Report(MobileStep.Step2, ProgressImage.Fail, MobileSyncStrings.ErrExternalDriveNotFound, "", selFile.DeviceName)
                Return CopyToDev.NoDevFound
            End If

            Dim destFolder = TryFindMobileFolder(drive)
            If destFolder Is Nothing Then
                Report(MobileStep.Step2, ProgressImage.Fail, MobileSyncStrings.ErrDestFolderNotFound, "", selFile.DeviceName)
                Return CopyToDev.IncorrectDestFolder
            End If

            Log.Trace($"Dest folder path - {destFolder.full_path}")
            Dim count As Integer = destFolder.files.Count()
            If count <> 0 Then Return CopyToDev.CheckOtherFiles

            Dim srcFile As interfaces.IFile = drive_root.inst.parse_file(selFile.FileInfo.FullName)
            If srcFile Is Nothing Then
                Report(MobileStep.Step2, ProgressImage.Fail, MobileSyncStrings.ErrSrcFileNotFound, "", selFile.DeviceName)
                Return CopyToDev.NoSrcFile
            End If

            ' checkCount False leaves the check to the block below, which reports the failure and
            ' returns ErrorOnCopy instead of throwing.
            Await CopyToDeviceAsync(srcFile, destFolder.full_path, maxRetryFirstTime, False)

            ' Verify the file was actually copied
            If drive_root.inst.try_parse_folder(destFolder.full_path).files.Count() = 0 Then
                Report(MobileStep.Step2, ProgressImage.Fail, MobileSyncStrings.ErrFileNotCopied, "", selFile.DeviceName)
                Return CopyToDev.ErrorOnCopy
            End If

            Report(MobileStep.Step2, ProgressImage.Done, String.Format(MobileSyncStrings.MsgSuccessCopyToDev, selFile.FileInfo.Name), "", selFile.DeviceName)
            Return CopyToDev.Copied
        Catch ex As Exception
            Throw New InvalidOperationException("Es ist ein Fehler in der Funktion CopyToDeviceAsync aufgetreten.", ex)
        End Try
    End Function

    ''' <summary>
    ''' Imports a local .db3 file and maps the outcome to a MobileFileImportResult code. The count
    ''' from ImportAsync is read as a result code: 0 marks the file Imported with the current time,
    ''' 1 gives NoDataFound, and anything else gives ErrorOnImport. Both non-zero cases set status
    ''' Error. Example: a return of 2 reports failure and yields ErrorOnImport. The extension check
    ''' is case-sensitive, so "x.DB3" is refused before any setting changes.
    ''' </summary>
    Friend Async Function ImportMobileFileAsync(selFile As FileInfoExt) As Task(Of Integer)
        If selFile Is Nothing Then
            Throw New ArgumentNullException(NameOf(selFile))
        End If

        If Not String.Equals(selFile.FileInfo.Extension, ".db3") Then
            Report(MobileStep.Step2, ProgressImage.Fail, MobileSyncStrings.MsgSelectDb3File, "", selFile.DeviceName)
            Return MobileFileImportResult.FileNotDb3
        End If

        ' Store original dialog setting and temporarily disable to prevent blocking
        Dim originalDialogSetting As Boolean = drive_root.inst.auto_close_win_dialogs
        ' Set to False to prevent a drive disconnection dialog from blocking import
        drive_root.inst.auto_close_win_dialogs = False

        Try
            Dim importMngr As New MobileDbImport(App) With {
            .DbDir = selFile.FileInfo.DirectoryName,
            .DbFileName = selFile.FileName
        }

            ' When GetDevice yields Nothing, the import is not started and NoDataName is returned.
            If importMngr.GetDevice() Is Nothing Then
                Report(MobileStep.Step2, ProgressImage.Fail, MobileSyncStrings.MsgNoDevNameInImportFile, "", selFile.DeviceName)
                Return MobileFileImportResult.NoDataName
            End If

            Dim importedItems As Integer = Await importMngr.ImportAsync(progressInfo)

            If importedItems = 0 Then
                selFile.Status = FileStatus.Imported
                selFile.ImportedDate = Now
                Report(MobileStep.Step2, ProgressImage.Done, String.Format(MobileSyncStrings.MsgFileImported, selFile.FileName), "", selFile.DeviceName)
                Return MobileFileImportResult.Imported
            Else
                selFile.Status = FileStatus.Error
                Report(MobileStep.Step2, ProgressImage.Fail, MobileSyncStrings.ErrFileNotImported, "", selFile.DeviceName)
                If importedItems = 1 Then
                    Return MobileFileImportResult.NoDataFound
                End If
                Return MobileFileImportResult.ErrorOnImport
            End If

        Finally
            ' Always restore the original dialog setting
            drive_root.inst.auto_close_win_dialogs = originalDialogSetting
        End Try
    End Function

    ''' <summary>
    ''' Imports from each given device in turn, with progress steps 1 copy, 2 import and 3 archive.
    ''' A device with nothing copied skips steps 2 and 3. Imported and archived marks the file
    ''' Completed and deletes the local copy but keeps it listed. NoDataFound marks it Completed
    ''' without archiving. Any other import result, or a failed archive, passes the file's path to
    ''' dir.CopyFileFromTemp. Any exception stops the remaining devices and is reported once with
    ''' its message.
    ''' </summary>
    Friend Async Function StartImportAllAsync(conectedDevices As IEnumerable(Of DirectoryInfoExt)) As Task
        If conectedDevices Is Nothing Then
            Return
        End If

        Try
            Dim count = conectedDevices.Count() - 1
            For i = 0 To count
                Dim dir = conectedDevices(i)
                ' The bottom text shows the position, for example 2 of 5 for the second device.
                Report(btmTxt:=String.Format(MobileSyncStrings.MsgCountInProcess, i + 1, conectedDevices.Count))

                Report(MobileStep.Step1, ProgressImage.Wait, String.Format(MobileSyncStrings.MsgCopyFromDev, dir.DeviceName))
                Report(MobileStep.Step2, ProgressImage.Wait, MobileSyncStrings.MsgStepImport)
                Report(MobileStep.Step3, ProgressImage.Wait, MobileSyncStrings.MsgStepArchivate)

                Dim file = CopyFromDevice(dir)
                If file Is Nothing Then
                    Report(MobileStep.Step2, ProgressImage.Skip)
                    Report(MobileStep.Step3, ProgressImage.Skip)
                    Continue For
                End If

                ' Add file to FileListInternal so it can be tracked and displayed
                FileListInternal.Add(file)
                file.Status = FileStatus.InProcess

                Dim result = Await ImportMobileFileAsync(file)

                If result <> MobileFileImportResult.Imported Then
                    Report(MobileStep.Step3, ProgressImage.Skip)
                    If result <> MobileFileImportResult.NoDataFound Then
                        dir.CopyFileFromTemp(file.FileInfo.FullName)
                    Else
                        file.Status = FileStatus.Сompleted
                    End If
                ElseIf Archivate(file, TechDataMngr.Devices.FindByName(dir.DeviceName)) Then
                    file.Status = FileStatus.Сompleted
                    DeleteFile(file, True)

                    Report(MobileStep.Step3, ProgressImage.Done, String.Format(MobileSyncStrings.MsgFileArchivated, file.FileName), "", dir.DeviceName)
                Else
                    dir.CopyFileFromTemp(file.FileInfo.FullName)
                    Report(MobileStep.Step3, ProgressImage.Fail, String.Format(MobileSyncStrings.ErrFileNotArchivated, file.FileName), "", dir.DeviceName)
                End If
            Next i

            ' Reports all devices as handled, for example 5 of 5, even when some were skipped.
            Report(btmTxt:=String.Format(MobileSyncStrings.MsgCountHandled, conectedDevices.Count, conectedDevices.Count))

        Catch ex As Exception
            Report(img:=ProgressImage.Fail, txt:=If(Not String.IsNullOrEmpty(ex.Message), ex.Message, MobileSyncStrings.ErrInExternalDriveLib))
        End Try
    End Function

    ''' <summary>
    ''' Exports the device's data into a new database under the folder's output path, creating that
    ''' folder first. Returns Nothing for Nothing, for the root, for an empty output path or for a
    ''' failed export. Otherwise it returns an entry with status Created for the exported file.
    ''' </summary>
    Friend Async Function CreateMobileFileAsync(selectedDir As DirectoryInfoExt) As Task(Of FileInfoExt)
        If selectedDir Is Nothing OrElse selectedDir.DirType = DirType.Root Then
            Return Nothing
        End If

        Dim pathToOutput = selectedDir.GetPathToOuput()
        If String.IsNullOrWhiteSpace(pathToOutput) Then
            Return Nothing
        End If

        Directory.CreateDirectory(pathToOutput)
        Dim exportMngr As New MobileDbExport(App, TechDataMngr.Devices.FindByName(selectedDir.DeviceName)) With {.DbDir = pathToOutput}
        Dim result = Await exportMngr.ExportAsync(progressInfo)

        If result Then
            Dim dbFile As New FileInfo(exportMngr.DbFilePath)
            Return If(dbFile Is Nothing, Nothing, New FileInfoExt(exportMngr.Device.DeviceName, dbFile, FileStatus.Created, RootDirPath))
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Exports to each given device in turn, with progress steps 1 create file, 2 copy to device
    ''' and 3 delete local copy. A device not confirmed empty is skipped before any file is made.
    ''' Failed copies are collected and retried once after all devices, with retry argument 100
    ''' instead of 200. Successful copies wait one second, are marked Completed, and their local
    ''' file is deleted while the entry stays listed. Any exception stops the remaining devices and
    ''' is reported once.
    ''' </summary>
    Friend Async Function StartExportAllAsync(conectedDevices As IEnumerable(Of DirectoryInfoExt)) As Task
        If conectedDevices Is Nothing Then
            Return
        End If

        Try
            ' Keyed by folder entry. If the same entry is passed twice and both copies fail, Add
            ' throws, which ends the run through the outer Catch.
            Dim lstDic As New Dictionary(Of DirectoryInfoExt, FileInfoExt)()

            Dim count = conectedDevices.Count() - 1
            For i = 0 To count
                Dim dir = conectedDevices(i)
                Report(btmTxt:=String.Format(MobileSyncStrings.MsgCountInProcess, i + 1, conectedDevices.Count))

                Report(MobileStep.Step1, ProgressImage.Wait, String.Format(MobileSyncStrings.MsgCreateExportFile, dir.DeviceName))
                Report(MobileStep.Step2, ProgressImage.Wait, MobileSyncStrings.MsgStepCopyToDev)
                Report(MobileStep.Step3, ProgressImage.Wait, MobileSyncStrings.MsgStepDelete)


                ' Check if device is empty before copying
                If Not IsDeviceEmpty(dir) Then
                    ' Device already has files - skip it
                    Log.Error(String.Format(MobileSyncStrings.ErrDevNotEmpty, dir.DeviceName))
                    Report(MobileStep.Step1, ProgressImage.Fail, String.Format(MobileSyncStrings.ErrDevNotEmpty, dir.DeviceName), "", dir.DeviceName)
                    Report(MobileStep.Step2, ProgressImage.Skip, "", "", "")
                    Report(MobileStep.Step3, ProgressImage.Skip, "", "", "")
                    Continue For
                End If

                Dim selFile As FileInfoExt = Await CreateMobileFileAsync(dir)

                If selFile Is Nothing Then
                    Report(MobileStep.Step1, ProgressImage.Fail, String.Format(MobileSyncStrings.ErrExportFileNotCreated, dir.DeviceName), "", dir.DeviceName)
                    Report(MobileStep.Step2, ProgressImage.Skip)
                    Report(MobileStep.Step3, ProgressImage.Skip)
                    Continue For
                End If

                FileListInternal.Add(selFile)
                selFile.Status = FileStatus.InProcess
                Report(MobileStep.Step1, ProgressImage.Done, String.Format(MobileSyncStrings.MsgSuccessInExport, selFile), "", dir.DeviceName)
                Await Task.Delay(300)

                ' Retry with longer timeout - external devices (phones/tablets) need more time
                Dim result = Await CopyToDeviceAsync(selFile, 200)

                ' Any code other than Copied, including CheckOtherFiles, queues the file for the
                ' retry pass.
                If result <> CopyToDev.Copied Then
                    ' Copy failed - don't delete, preserve file
                    lstDic.Add(dir, selFile)
                    selFile.Status = FileStatus.Error
                    Report(MobileStep.Step3, ProgressImage.Skip)
                    Continue For
                End If

                ' Copy succeeded and verified - delete source file
                Await Task.Delay(1000)
                selFile.Status = FileStatus.Сompleted

                ' A delete error is turned into False here, so the loop continues with the next
                ' device instead of ending the run.
                Dim deleted As Boolean
                Try
                    deleted = DeleteFile(selFile, True)
                Catch ex As Exception
                    deleted = False
                End Try

                If deleted Then
                    Report(MobileStep.Step3, ProgressImage.Done, String.Format(MobileSyncStrings.MsgFileDeleted, selFile), "", dir.DeviceName)
                Else
                    dir.CopyFileFromTemp(selFile.FileInfo.FullName)
                    Report(MobileStep.Step3, ProgressImage.Fail, String.Format(MobileSyncStrings.MsgFileNotDeleted, selFile.FileName), "", dir.DeviceName)
                End If

                ' Small delay after deletion
                Await Task.Delay(1000)
            Next i

            ' The retry pass runs only after every device has been handled once. Its exceptions
            ' reach the Catch below.
            Await RepeatCopyAsync(lstDic)

            Report(btmTxt:=String.Format(MobileSyncStrings.MsgCountHandled, conectedDevices.Count, conectedDevices.Count))

        Catch ex As Exception
            Report(img:=ProgressImage.Fail, txt:=If(Not String.IsNullOrEmpty(ex.Message), ex.Message, MobileSyncStrings.ErrInExternalDriveLib))
        End Try
    End Function

    ''' <summary>
    ''' Makes one more copy attempt for each queued file. Success marks it Completed and deletes the
    ''' local file while keeping it listed. Failure marks it Error and passes its path to the
    ''' folder's CopyFileFromTemp. A device whose folder already holds a file after the first
    ''' attempt returns CheckOtherFiles here and is marked Error. Any exception, including one from
    ''' DeleteFile, stops the remaining retries and is rethrown wrapped.
    ''' </summary>
    Private Async Function RepeatCopyAsync(list As Dictionary(Of DirectoryInfoExt, FileInfoExt)) As Task
        Try
            For Each keyValuePair In list
                Dim result = Await CopyToDeviceAsync(keyValuePair.Value, 100)

                If result <> CopyToDev.Copied Then
                    keyValuePair.Value.Status = FileStatus.Error
                    keyValuePair.Key.CopyFileFromTemp(keyValuePair.Value.FileInfo.FullName)
                Else
                    keyValuePair.Value.Status = FileStatus.Сompleted
                    DeleteFile(keyValuePair.Value, True)
                End If
            Next keyValuePair
        Catch ex As Exception
            Throw New InvalidOperationException("Es ist ein Fehler in der Funktion RepeatCopyAsync aufgetreten.", ex)
        End Try
    End Function

#End Region
End Class
