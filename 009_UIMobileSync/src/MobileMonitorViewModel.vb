' Drives a window that monitors mobile device folders under one root directory. It lists their
' files, imports and exports data, copies files to and from connected devices, and archives,
' restores and deletes files. The view model resolves the root path first, then creates a
' MobileMonitorManager that owns the file list, the directory tree and the device operations. The
' view model wraps that list in a sorted, filtered view and turns each command into message-box
' dialogs and manager calls. Most commands disable the controls while they run, and many end with
' Refresh, which rebuilds the manager's data and restores the previous directory and file
' selection.
Imports System.Collections.ObjectModel
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.IO
Imports System.Runtime.CompilerServices
Imports System.Text
Imports System.Threading.Tasks
Imports System.Windows
Imports System.Windows.Data
Imports System.Windows.Forms
Imports System.Windows.Input
Imports MessageBox = System.Windows.Forms.MessageBox

Imports Api.MobileSync.DeviceExtension
Imports Api.MobileSync.FileInfoExt
Imports Api

Imports Ixtelix.Core.Logging
Imports Api.AppSettings
Imports Api.MobileSync
Imports Api.TechnicalData
Imports Ixtelix.UserManagement.Api
Imports Ixtelix.Windows
Imports Ixtelix.Windows.Tools


''' <summary>
''' Binds the window to the manager. Selection state lives here, while the file collection and
''' directory tree are owned by MobileMonitorManager and are reached through pass-through
''' properties.
''' </summary>
Public Class MobileMonitorViewModel
    Inherits Ixtelix.Tasks.Wpf.ViewModelBaseWithProgress

#Region "Fields"

    Private ReadOnly _app As Api.Application
    ''' <summary>
    ''' Wraps the manager's file collection so the window can sort and filter it without copying the
    ''' files.
    ''' </summary>
    Private ReadOnly sourceList As New CollectionViewSource
    ''' <summary>
    ''' Sorts the list by the FileLastWriteTime property, newest first.
    ''' </summary>
    Private ReadOnly sortDescription As New SortDescription("FileLastWriteTime", ListSortDirection.Descending)

    ''' <summary>
    ''' Set by RootDirPath when the user presses Cancel on a root-folder warning. It is Friend so
    ''' the owning window can read it after construction.
    ''' </summary>
    Friend cancelLoad As Boolean
    ''' <summary>
    ''' Becomes the owner of the progress window and gets focus back when that window closes, so it
    ''' must be assigned before an import or export opens the progress window.
    ''' </summary>
    Friend ownerWin As MobileMonitorWindow

    Private _selDir As DirectoryInfoExt
    Private _selFile As FileInfoExt
    Private _rootDirs As ObservableCollection(Of DirectoryInfoExt)

    ''' <summary>
    ''' Cached by RootDirPath after the first read, so the settings lookup and its warning dialogs
    ''' run only once per view model.
    ''' </summary>
    Private _rootDirPath As String
    ''' <summary>
    ''' Becomes True only when RootDirPath falls back to the default folder, and is then passed to
    ''' CreateDeviceFolders in the constructor.
    ''' </summary>
    Private createRootIfNotExists As Boolean

    ''' <summary>
    ''' Set after a file is archived successfully. The next time the archive folder is selected,
    ''' OnPropertyChanged uses it to run one Refresh and then clears it.
    ''' </summary>
    Private mustRefresh As Boolean
    ''' <summary>
    ''' Re-entrancy guard for Refresh. Refresh can trigger itself indirectly by setting SelDir,
    ''' which runs OnPropertyChanged.
    ''' </summary>
    Private isRefreshInProgress As Boolean
    Private _isControlEnabled As Boolean = True
    ''' <summary>
    ''' A Progress(Of T) captures the synchronization context in effect when it is created. Because
    ''' it is built in the constructor, ProgressChanged runs on that thread, which here is the UI
    ''' thread if the view model is created there.
    ''' </summary>
    Dim mobileProgress As Progress(Of MobileProgressInfo)
    ''' <summary>
    ''' Declared WithEvents so ProgressWindow_Closed can clear the field when the user or code
    ''' closes the window.
    ''' </summary>
    Private WithEvents ProgressWindow As MobileProgressWindow
    Private _MobileMngr As MobileMonitorManager
#End Region 'Fields

#Region "Ctors"

    ''' <summary>
    ''' Order matters in the constructor. Arguments are evaluated left to right, so RootDirPath runs
    ''' first and may set createRootIfNotExists before the flag is read in the same call. The
    ''' manager must exist before FileListInternal and RootDir are read, because both come from it.
    ''' </summary>
    Public Sub New(app As Api.Application)
        If app Is Nothing Then Throw New ArgumentNullException(NameOf(app))
        Me._app = app
        ' Creates a folder for each known device under the resolved root. The flag controls
        ' whether the root itself is created when it is missing.
        Api.MobileSync.DeviceExtension.CreateDeviceFolders(_app.TechnicalDataManager.Devices, RootDirPath, createRootIfNotExists)
        mobileProgress = New Progress(Of MobileProgressInfo)
        AddHandler mobileProgress.ProgressChanged, AddressOf ProgressChanged
        ' The manager receives both progress channels: mobileProgress for import/export details
        ' shown in the progress window, and the inherited Progress of the base class.
        _MobileMngr = New MobileMonitorManager(app, RootDirPath, mobileProgress, Progress)
        sourceList.Source = FileListInternal
        ' Sets the backing field directly, so no PropertyChanged is raised here and no filter is
        ' applied to the view until SelDir is first assigned through the property.
        _selDir = RootDir
    End Sub

#End Region 'Ctors


#Region "Properties"
    Public ReadOnly Property App As Api.Application
        Get
            Return Me._app
        End Get
    End Property

    ''' <summary>
    ''' Set by Archivate when the user presses Cancel. Archive reads it after each failed file,
    ''' resets it and stops processing the remaining files.
    ''' </summary>
    Dim cancelArhivation As Boolean
#End Region 'Properties

#Region "Manager Logic "
    Public ReadOnly Property MobileMngr As MobileMonitorManager
        Get
            Return _MobileMngr
        End Get
    End Property

    ''' <summary>
    ''' The setter raises PropertyChanged even when the same directory is assigned again. Refresh
    ''' relies on this, because reassigning SelDir re-runs the filter and archive loading in
    ''' OnPropertyChanged.
    ''' </summary>
    Public Property SelDir As DirectoryInfoExt
        Get
            Return Me._selDir
        End Get
        Set(value As DirectoryInfoExt)
            Me._selDir = value
            Me.OnPropertyChanged()
        End Set
    End Property


    ''' <summary>
    ''' The manager owns this collection. Removing an item from it, as DeleteFile does, removes the
    ''' item from the bound view.
    ''' </summary>
    Private ReadOnly Property FileListInternal As ObservableCollection(Of FileInfoExt)
        Get
            Return MobileMngr.FileListInternal
        End Get
    End Property

    Public ReadOnly Property RootDir As DirectoryInfoExt
        Get
            Return MobileMngr.RootDir
        End Get
    End Property

    ''' <summary>
    ''' Built lazily as a one-element collection holding the root directory, so a tree control can
    ''' bind to a single top node. After the first call it keeps returning that same root instance.
    ''' </summary>
    Public ReadOnly Property SubDirs As ObservableCollection(Of DirectoryInfoExt)
        Get
            If (_rootDirs Is Nothing) Then
                _rootDirs = New ObservableCollection(Of DirectoryInfoExt)
                _rootDirs.Add(RootDir)
            End If
            Return _rootDirs
        End Get
    End Property


    ''' <summary>
    ''' Returns the default view of sourceList with the newest-first sort description added, so the
    ''' grid always shows the most recent files at the top.
    ''' </summary>
    Public ReadOnly Property FileListView As ICollectionView
        Get
            Dim view = sourceList.View
            view.SortDescriptions.Add(sortDescription)
            Return view
        End Get
    End Property

    ''' <summary>
    ''' Resolves the root folder in one of three ways. A blank setting or a setting that points to a
    ''' missing directory shows a warning and falls back to a "DeviceRoot" folder under the user's
    ''' documents folder, flagged for creation. Otherwise the configured path is used as is. For
    ''' example, an empty setting yields Documents\DeviceRoot with createRootIfNotExists = True.
    ''' Pressing Cancel only records cancelLoad; the fallback path is still returned.
    ''' </summary>
    Public ReadOnly Property RootDirPath As String
        Get
            If (_rootDirPath Is Nothing) Then
                Dim tmpPath = Api.AppSettings.AppSettingsHelper.GetMobileMonitorRootDir(App.AppSettingsManager)
                If String.IsNullOrWhiteSpace(tmpPath) Then
                    If MessageBox.Show(String.Format(MobileSyncStrings.MsgSysParamNotFound, 137), MobileSyncStrings.MsgTitleMobileMonitor, MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation) = Windows.Forms.DialogResult.Cancel Then
                        cancelLoad = True
                    End If
                    createRootIfNotExists = True
                    _rootDirPath = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "DeviceRoot")
                ElseIf Not Directory.Exists(tmpPath) Then
                    If MessageBox.Show(String.Format(MobileSyncStrings.MsgParamPathIncorrect, 137), MobileSyncStrings.MsgTitleMobileMonitor, MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation) = Windows.Forms.DialogResult.Cancel Then
                        cancelLoad = True
                    End If
                    createRootIfNotExists = True
                    _rootDirPath = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "DeviceRoot")
                Else
                    _rootDirPath = tmpPath
                End If
            End If
            Return _rootDirPath
        End Get
    End Property

    ''' <summary>
    ''' Raises PropertyChanged only when the new value differs by Object.Equals, so rebinding the
    ''' same file does not cause extra notifications.
    ''' </summary>
    Public Property SelFile As FileInfoExt
        Get
            Return Me._selFile
        End Get
        Set(value As FileInfoExt)
            If Not Object.Equals(value, Me._selFile) Then
                Me._selFile = value
                Me.OnPropertyChanged()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Every change is also forwarded by OnPropertyChanged to the progress window's CanClose flag.
    ''' </summary>
    Public Property IsControlEnabled As Boolean
        Get
            Return Me._isControlEnabled
        End Get
        Set(value As Boolean)
            If Me._isControlEnabled <> value Then
                Me._isControlEnabled = value
                Me.OnPropertyChanged()
            End If
        End Set
    End Property
#End Region

#Region "FileInfo Loading"

    ''' <summary>
    ''' Runs synchronously under a wait cursor. The manager fills FileListInternal from the root
    ''' directory, and the filtered view updates through the collection's change notifications.
    ''' </summary>
    Public Sub LoadFileInfo()
        UIHelper.SetWaitCursor()
        MobileMngr.GetFiles(RootDir.DirInfo, 1)
        UIHelper.RemoveWaitCursor()
    End Sub

#End Region 'FileInfo Loading

#Region "Import/Export/Copy private methods"

    ''' <summary>
    ''' Copies one database file from the connected device matching dir.DeviceName into dir and
    ''' returns its FileInfoExt. It returns Nothing after showing a message when the device, folder
    ''' or file is missing, when the user declines to overwrite, or when the copy fails. The outer
    ''' Catch covers errors from the drive library during lookup. The inner Catch logs errors that
    ''' happen during the copy itself.
    ''' </summary>
    Private Function CopyFilesFromDevice(dir As DirectoryInfoExt) As FileInfoExt

        Try
            ' Devices are matched only by friendly name against the directory's device name. The
            ' first match wins.
            Dim device = Drives.Where(Function(itm) itm.friendly_name = dir.DeviceName).FirstOrDefault()
            If device Is Nothing Then
                MessageBox.Show(String.Format(MobileSyncStrings.MsgConnectedDeviceNotFound, dir.DeviceName), MobileSyncStrings.MsgTitleMobileMonitor, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return Nothing
            End If
            ' The device-side folder is fixed as the drive's root name plus
            ' "/Phone/Documents/SQLite". Only the first file found there is copied.
            Dim folder As ExternalDriveLib.interfaces.IFolder = device.parse_folder(device.root_name + "/Phone/Documents/SQLite")
            If folder Is Nothing Then Return Nothing
            Dim devFile As ExternalDriveLib.interfaces.IFile = folder.files.FirstOrDefault()
            If devFile Is Nothing Then
                MessageBox.Show(String.Format(Api.MobileSync.MobileSyncStrings.MsgNoFilesOnDevice, dir.DeviceName), MobileSyncStrings.MsgTitleMobileMonitor, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return Nothing
            End If
            Try
                ' The overwrite prompt appears only when dir already holds a file with exactly the
                ' same name. Answering No aborts the whole copy.
                If (dir.DirInfo.GetFiles().Where(Function(file1) file1.Name = devFile.name).Count > 0) Then
                    Dim showDialog = MessageBox.Show(String.Format(MobileSyncStrings.MsgQstOverrideExistingFile, devFile.name), MobileSyncStrings.MsgTitleMobileMonitor, MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation)
                    If showDialog = Windows.Forms.DialogResult.No Then Return Nothing
                End If

                ' A Nothing result from the manager means the copy failed. It is reported and the
                ' method returns without touching dir.
                Dim result = MobileMngr.CopyFromDevice(dir, devFile)
                If result Is Nothing Then
                    MessageBox.Show(Api.MobileSync.MobileSyncStrings.ErrCopyFromDev, MobileSyncStrings.MsgTitleMobileMonitor, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return Nothing

                End If
                ' Moves the copied file from its temporary location into the device directory
                ' before reporting success.
                dir.CopyFileFromTemp(result.FileInfo.FullName)
                MessageBox.Show(String.Format(Api.MobileSync.MobileSyncStrings.MsgSuccessCopyFromDev, devFile.name), MobileSyncStrings.MsgTitleMobileMonitor, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return result
            Catch ex As Exception
                Log.Fatal(ex)
                MessageBox.Show(String.Format(MobileSyncStrings.MsgCloseAppReconnectRetry, dir.DeviceName), MobileSyncStrings.MsgTitleMobileMonitor, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return Nothing
            End Try
        Catch ex As Exception
            MessageBox.Show(Api.MobileSync.MobileSyncStrings.ErrInExternalDriveLib, MobileSyncStrings.MsgTitleMobileMonitor, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Archives one file for the named device and returns True only when the manager archives it.
    ''' Every False return either follows a message or leaves cancelArhivation set, which Archive
    ''' uses to stop the whole batch. A success sets mustRefresh so the archive folder is reloaded
    ''' the next time it is opened.
    ''' </summary>
    Private Function Archivate(selectedFile As Api.MobileSync.FileInfoExt, deviceName As String) As Boolean
        If selectedFile Is Nothing Then Throw New ArgumentNullException(NameOf(selectedFile))
        Dim tmpDevice = App.TechnicalDataManager.Devices.FindByName(deviceName)
        ' A device that is not in the technical database cannot be archived. OK skips this file;
        ' Cancel also stops the batch.
        If tmpDevice Is Nothing Then
            Dim showDialog = MessageBox.Show(String.Format(MobileSyncStrings.MsgDeviceNotFoundInDb, deviceName), MobileSyncStrings.MsgTitleMobileMonitor, MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation)
            If showDialog = Windows.Forms.DialogResult.Cancel Then
                cancelArhivation = True

            End If
            ' Assigning the function name sets the return value without leaving the method. The
            ' method then ends because the Else branch is skipped.
            Archivate = False
        Else
            ' A file that was not imported needs extra confirmation. Yes asks a second time, No
            ' skips only this file, and Cancel skips it and stops the batch. Any answer that is
            ' not handled falls through to archiving.
            If (Not selectedFile.Status = FileStatus.Imported) Then
                Select Case MessageBox.Show(String.Format(MobileSyncStrings.MsgCannotArchiveNotImportedFile, selectedFile.FileName), MobileSyncStrings.MsgTitleMobileMonitor, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Exclamation)

                    Case Windows.Forms.DialogResult.Yes
                        If (MessageBox.Show(MobileSyncStrings.MsgQstSureArchive, MobileSyncStrings.MsgTitleMobileMonitor, MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) = Windows.Forms.DialogResult.No) Then
                            Return False
                        End If
                    Case Windows.Forms.DialogResult.No
                        Return False
                    Case Windows.Forms.DialogResult.Cancel
                        cancelArhivation = True
                        Return False
                End Select
            End If
            Try
                ' The same error message is shown whether the manager returns False or throws, so
                ' the caller only needs to handle a False return.
                If (MobileMngr.Archivate(selectedFile, tmpDevice)) Then
                    mustRefresh = True
                    Return True
                Else
                    MessageBox.Show(String.Format(Api.MobileSync.MobileSyncStrings.ErrFileNotArchivated, selectedFile.FileName), MobileSyncStrings.MsgTitleMobileMonitor, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return False
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format(Api.MobileSync.MobileSyncStrings.ErrFileNotArchivated, selectedFile.FileName), MobileSyncStrings.MsgTitleMobileMonitor, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End Try
        End If
    End Function

    ''' <summary>
    ''' Builds the target path for a restored file in the device's input or output folder. For
    ''' example, "log.db3" becomes "log" + RestoredFileLable + ".db3". If that file exists and the
    ''' user agrees, it is deleted and the same path is reused. If the user declines, a " (n)"
    ''' counter is added instead, where n counts the files whose names contain the base name.
    ''' </summary>
    Private Function DefineRestoredFilePath(selectedFile As FileInfoExt, destDirName As String) As String
        Dim dir As DirectoryInfoExt = MobileMngr.FindDirectory(selectedFile.DeviceName, destDirName)
        Dim fileName = New StringBuilder()
        fileName.Append(Path.GetFileNameWithoutExtension(selectedFile.FileName))
        ' The label is appended only once, so restoring an already-restored file does not stack
        ' labels.
        If fileName.ToString().IndexOf(RestoredFileLable) = -1 Then
            fileName.Append(RestoredFileLable)
        End If

        Dim fullPath = Path.Combine(dir.DirInfo.FullName, fileName.ToString() + Path.GetExtension(selectedFile.FileName))

        If File.Exists(fullPath) Then
            Dim showDialog = MessageBox.Show(String.Format(MobileSyncStrings.MsgQstDeleteExistingFile, selectedFile.FileName, selectedFile.DeviceName, destDirName), MobileSyncStrings.MsgTitleMobileMonitor, MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If showDialog = Windows.Forms.DialogResult.Yes Then
                File.Delete(fullPath)
                Return fullPath
            End If
        Else
            Return fullPath
        End If


        ' Matches by substring, so the existing labelled file is included in the count. For
        ' example, with only "log<label>.db3" present, n = 1 and the result is "log<label>
        ' (1).db3".
        Dim filesWithTheSameName = dir.DirInfo.GetFiles().Where(Function(itm) itm.Name.IndexOf(fileName.ToString()) > -1).ToList()
        If filesWithTheSameName.Count > 0 Then
            fileName.Append(" (")
            fileName.Append(filesWithTheSameName.Count)
            fileName.Append(")")
        End If

        ' The extension is appended after the counter, so the counter sits between the label and
        ' the extension.
        fileName.Append(Path.GetExtension(selectedFile.FileName))

        Return Path.Combine(dir.DirInfo.FullName, fileName.ToString())


    End Function

    ''' <summary>
    ''' Returns the device directories under the root that are marked as connected, or Nothing when
    ''' there are none. In the Nothing case it shows an error and re-enables the controls itself,
    ''' because its callers only re-enable them on the success path. The result is a deferred LINQ
    ''' query, so IsDevConected is read again each time the result is enumerated.
    ''' </summary>
    Private Function GetConnectedDevices() As IEnumerable(Of DirectoryInfoExt)
        Dim tmpSelectedDevices = From itm As DirectoryInfoExt In RootDir.SubDirs
                                 Where itm.IsDevConected
        If tmpSelectedDevices.Count = 0 Then
            Log.Trace("No connected devices")
            MessageBox.Show(MobileSyncStrings.MsgNoConnDevToImport, MobileSyncStrings.MsgTitleMobileMonitor, MessageBoxButtons.OK, MessageBoxIcon.Error)
            IsControlEnabled = True
            Return Nothing
        Else
            For Each connectedDevice As DirectoryInfoExt In tmpSelectedDevices
                Log.Trace(String.Format("{0} connected", connectedDevice.DeviceName))
            Next
            Return tmpSelectedDevices
        End If
    End Function

    ''' <summary>
    ''' Shows the latest progress report by making it the progress window's DataContext. Reports
    ''' that arrive while no progress window is open are dropped.
    ''' </summary>
    Private Sub ProgressChanged(sender As Object, e As MobileProgressInfo)
        If ProgressWindow IsNot Nothing Then
            ProgressWindow.DataContext = e
        End If
    End Sub

    ''' <summary>
    ''' Uses the manager's shared logger, so messages from the view model and the manager go to the
    ''' same log.
    ''' </summary>
    Public Shared ReadOnly Property Log As SimpleLogger
        Get
            Return MobileMonitorManager.Log
        End Get
    End Property

    ''' <summary>
    ''' Reads the drive list from the drive library's singleton root each time, so newly attached
    ''' devices are seen on the next call.
    ''' </summary>
    Private Shared ReadOnly Property Drives As IReadOnlyList(Of ExternalDriveLib.interfaces.IDrive)
        Get
            Return ExternalDriveLib.drive_root.inst.drives
        End Get
    End Property
    ''' <summary>
    ''' Opens at most one progress window at a time. It is owned by ownerWin, and its close button
    ''' is bound to CloseProgressWinCommand.
    ''' </summary>
    Private Sub OpenProgressWindow()
        If ProgressWindow Is Nothing Then
            ProgressWindow = New MobileProgressWindow With {.Owner = ownerWin, .CloseBtnCommand = CloseProgressWinCommand}
            ProgressWindow.Show()
        End If
    End Sub


    ''' <summary>
    ''' Clearing the field lets the next import or export open a fresh window and stops
    ''' ProgressChanged from writing to a closed one.
    ''' </summary>
    Private Sub ProgressWindow_Closed(sender As Object, e As EventArgs) Handles ProgressWindow.Closed
        ProgressWindow = Nothing
        ownerWin.Focus()
    End Sub

    Private Sub SelectFileMessage()
        MessageBox.Show(MobileSyncStrings.MsgNoFileSelected, MobileSyncStrings.MsgTitleMobileMonitor, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
    End Sub


#End Region

#Region "File Delete Logic"
    ''' <summary>
    ''' Deletes several files. When none of them has Created status, a single Yes/No prompt deletes
    ''' all of them. Otherwise, after a Yes/No/Cancel prompt, files of other statuses are deleted
    ''' without further questions, and each Created file gets its own dialog. Yes deletes that file.
    ''' YesToAll deletes it and every later file without asking. NoToAll silently skips later
    ''' Created files. Closing the dialog stops the loop.
    ''' </summary>
    Public Sub DeleteMany(fileList As List(Of FileInfoExt))
        If fileList.Where(Function(itm) itm.Status.Equals(FileStatus.Created)).Count() = 0 Then
            ' Button2 makes No the default, so pressing Enter does not delete anything.
            Dim dialogResult = MessageBox.Show(MobileSyncStrings.MsgQstSureDeleteAllSelected, MobileSyncStrings.MsgTitleMobileMonitor, MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2)
            If dialogResult = Windows.Forms.DialogResult.Yes Then
                DeleteAll(fileList)
            End If
        Else
            Dim dialogResult = MessageBox.Show(MobileSyncStrings.MsgQstSureDeleteAllSelected, MobileSyncStrings.MsgTitleMobileMonitor, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2)
            If dialogResult = Windows.Forms.DialogResult.Yes Then
                ' ind tracks the current position in fileList, so YesToAll can take the rest of
                ' the list starting at the current item.
                Dim ind As Int32 = -1
                Dim deleteAllNotImported As Boolean
                For Each item As FileInfoExt In fileList
                    ind += 1
                    If Not (item.Status.Equals(FileStatus.Created)) Then
                        DeleteFile(item)
                    Else
                        If (item.Status.Equals(FileStatus.Created)) Then
                            If (Not deleteAllNotImported) Then
                                Dim warningMsg = New DeleteFilesWindow(String.Format(MobileSyncStrings.MsgQstSureDeleteNotImportedFile, item.FileName), MobileSyncStrings.MsgTitleMobileMonitor)
                                Dim warningResult = warningMsg.ShowDialog()
                                ' ShowDialog returns a nullable Boolean. A result that is not True
                                ' means the dialog was dismissed, which ends the loop and leaves
                                ' the remaining files untouched.
                                If (warningResult.Value) Then
                                    Select Case warningMsg.ClickResult
                                        Case DeleteFileMsgResult.Yes
                                            DeleteFile(item)
                                        Case DeleteFileMsgResult.YesToAll
                                            ' For example, with the list [A, B, C, D] and YesToAll
                                            ' chosen at B (ind = 1), GetRange(1, 3) returns B, C
                                            ' and D, and all three are deleted without further
                                            ' prompts.
                                            Dim itemToDelete As List(Of FileInfoExt) = fileList.GetRange(ind, fileList.Count - ind)
                                            DeleteAll(itemToDelete)
                                            Exit For
                                        Case DeleteFileMsgResult.NoToAll
                                            deleteAllNotImported = True
                                    End Select
                                Else
                                    Exit For
                                End If
                            End If
                        End If
                    End If
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' Deletes every file in the list with no prompts. Callers are expected to have confirmed
    ''' first.
    ''' </summary>
    Private Sub DeleteAll(fileList As List(Of FileInfoExt))
        For Each item As FileInfoExt In fileList
            DeleteFile(item)
        Next
    End Sub


    ''' <summary>
    ''' One Yes/No confirmation with No as the default.
    ''' </summary>
    Private Sub DeleteWithSmallWarning(selectedFile As FileInfoExt)
        Dim question As String = String.Format(MobileSyncStrings.MsgQstSureDeleteFile, selectedFile.FileName)
        Dim dialogResult = MessageBox.Show(question, MobileSyncStrings.MsgTitleMobileMonitor, MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2)
        If dialogResult = Windows.Forms.DialogResult.Yes Then
            DeleteFile(selectedFile)
        End If
    End Sub

    ''' <summary>
    ''' Used for input-folder files that were not imported. It asks twice, and both prompts default
    ''' to No.
    ''' </summary>
    Private Sub DeleteWithHeavyWarning(selectedFile As FileInfoExt)
        Dim question As String = String.Format(MobileSyncStrings.MsgQstSureDeleteNotImportedFile, selectedFile.FileName)
        Dim dialogResult = MessageBox.Show(question, MobileSyncStrings.MsgTitleMobileMonitor, MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2)
        If dialogResult = Windows.Forms.DialogResult.Yes Then
            Dim confimMsg = String.Format(MobileSyncStrings.MsgConfirmDeletingFile, selectedFile.FileName)
            Dim confimResult = MessageBox.Show(confimMsg, MobileSyncStrings.MsgTitleMobileMonitor, MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2)
            If confimResult = Windows.Forms.DialogResult.Yes Then
                DeleteFile(selectedFile)
            End If
        End If
    End Sub

    ''' <summary>
    ''' History entries are device-data records rather than files on disk. Deleting one removes the
    ''' matching record and saves the data manager, and the save runs even when no record is found.
    ''' Other entries delete their file on disk. The list entry is removed only after the delete
    ''' succeeds and only when leaveInListView is False. On any error a message is shown and the
    ''' entry stays in the list.
    ''' </summary>
    Public Sub DeleteFile(file As FileInfoExt, Optional leaveInListView As Boolean = False)
        If file Is Nothing Then Throw New ArgumentNullException(NameOf(file))
        Try
            If file.IsHistory Then
                Dim devData As DeviceData = App.TechnicalDataManager.DeviceDatas.Find(file.FileName)
                If Not devData Is Nothing Then
                    devData.Delete()
                End If
                App.TechnicalDataManager.DeviceDatas.Save(False)
            Else
                file.FileInfo.Delete()
            End If
            If leaveInListView = False Then
                FileListInternal.Remove(file)
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format(Api.MobileSync.MobileSyncStrings.MsgFileNotDeleted, file.FileName), MobileSyncStrings.MsgTitleMobileMonitor, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#End Region 'File Delete Logic

#Region "Commands"

    Public ReadOnly Property OpenFolderCommand As ICommand
        Get
            ' The command is disabled when no directory is selected or when the archive folder is
            ' selected.
            If _OpenFolder Is Nothing Then _OpenFolder = New UMRelayCommand(Me.GetType().Name, AddressOf OpenFolder, Function()
                                                                                                   If SelDir Is Nothing Then
                                                                                                       Return False
                                                                                                   End If

                                                                                                   If String.Equals(Me.SelDir.DirName, ArchiveFolderName) Then
                                                                                                       Return False
                                                                                                   End If
                                                                                                   Return True
                                                                                               End Function, NameOf(OpenFolderCommand))
            Return _OpenFolder
        End Get
    End Property
    Private _OpenFolder As ICommand

    ''' <summary>
    ''' Passing a directory path to Process.Start opens it in the Windows shell. The controls are
    ''' disabled only for the duration of that call.
    ''' </summary>
    Private Sub OpenFolder()
        UIServices.SetBusyState()
        Me.IsControlEnabled = False
        If Not String.IsNullOrWhiteSpace(SelDir.DirInfo.FullName) Then
            System.Diagnostics.Process.Start(SelDir.DirInfo.FullName)
        End If
        Me.IsControlEnabled = True
    End Sub

    <DisplayName("Refresh")>
    Public ReadOnly Property RefreshCommand As ICommand
        Get
            If _Refresh Is Nothing Then _Refresh = New UMRelayCommand(Me.GetType().Name, AddressOf Refresh, Function() True, NameOf(RefreshCommand))
            Return _Refresh
        End Get
    End Property
    Private _Refresh As ICommand

    ''' <summary>
    ''' Rebuilds the manager's data and restores the user's place. The previous directory is looked
    ''' up again in the rebuilt tree, by device name and folder name for the archive folder, and the
    ''' previous file by directory name and file name. The enabled state is re-enabled only if it
    ''' was enabled on entry, so a Refresh called from inside another command does not re-enable
    ''' controls early.
    ''' </summary>
    Private Sub Refresh()
        ' This guard is needed. Assigning SelDir below runs OnPropertyChanged, and that may call
        ' Refresh again while mustRefresh is still True. The nested call returns here instead of
        ' recursing.
        If isRefreshInProgress Then Exit Sub
        isRefreshInProgress = True
        UIHelper.SetWaitCursor()
        Dim isEnabled = Me.IsControlEnabled
        If (isEnabled) Then
            Me.IsControlEnabled = False
        End If
        Dim selectDir = SelDir
        Dim selectFile = SelFile
        ' The reset has to come before the device connection update and the reload, so the tree
        ' and file list are rebuilt from scratch.
        MobileMngr.ResetData()
        MobileMngr.UpdateDevicesContection(RootDir.SubDirs)
        LoadFileInfo()
        ' Setting SelDir, even to an equivalent directory, re-runs OnPropertyChanged. That
        ' reapplies the filter and, for the archive folder, reloads the history of the fresh
        ' directory object.
        If (selectDir Is Nothing) Then
            SelDir = RootDir
        Else
            If (String.Equals(selectDir.DirName, Api.MobileSync.DeviceExtension.ArchiveFolderName)) Then
                SelDir = MobileMngr.FindDirectory(selectDir.DeviceName, Me.SelDir.DirName)
            Else
                SelDir = MobileMngr.FindDirectory(selectDir)
            End If
        End If

        If selectFile IsNot Nothing AndAlso SelDir IsNot Nothing Then
            ' Matching is done by names rather than object identity, because the reload created
            ' new FileInfoExt instances. If the file no longer exists, the old selection is kept.
            Dim tmpFile = FileListInternal.Where(
               Function(itm) String.Equals(itm.DirName, SelDir.DirName) AndAlso Object.Equals(selectFile.FileName, itm.FileName)).FirstOrDefault()
            If tmpFile IsNot Nothing Then
                SelFile = tmpFile
            End If
        End If
        If (isEnabled) Then
            Me.IsControlEnabled = True
        End If
        isRefreshInProgress = False
        UIHelper.RemoveWaitCursor()
    End Sub

    Public ReadOnly Property ArchiveCommand As ICommand
        Get
            ' The command parameter is the list control's selection (an IList), which the manager
            ' converts to FileInfoExt items. The command is disabled when the selected file has
            ' ErrorAccess status, when no directory is selected, or when the archive folder is
            ' selected.
            If _Archive Is Nothing Then _Archive = New UMRelayCommand(Of Object)(Me.GetType().Name, Sub(selFiles) Archive(MobileMngr.GetListOfFileInfoExt(CType(selFiles, IList))), Function()
                                                                                                                                                                                         If SelFile IsNot Nothing Then
                                                                                                                                                                                             If SelFile.Status = FileStatus.ErrorAccess Then
                                                                                                                                                                                                 Return False
                                                                                                                                                                                             End If
                                                                                                                                                                                         End If
                                                                                                                                                                                         If SelDir Is Nothing Then
                                                                                                                                                                                             Return False
                                                                                                                                                                                         End If
                                                                                                                                                                                         If String.Equals(SelDir.DirName, ArchiveFolderName) Then
                                                                                                                                                                                             Return False
                                                                                                                                                                                         End If
                                                                                                                                                                                         Return True
                                                                                                                                                                                     End Function, NameOf(ArchiveCommand))

            Return _Archive
        End Get
    End Property
    Private _Archive As ICommand

    ''' <summary>
    ''' Archives each selected file and deletes the original after it has been archived, which also
    ''' removes it from the list. A Nothing list, produced when the selection cannot be converted,
    ''' only shows the select-a-file message.
    ''' </summary>
    Private Sub Archive(selItms As List(Of FileInfoExt))
        If (selItms Is Nothing) Then
            SelectFileMessage()
            Return
        End If
        UIServices.SetBusyState()
        Me.IsControlEnabled = False
        For Each selectedFile In selItms
            If Archivate(selectedFile, selectedFile.DeviceName) Then
                DeleteFile(selectedFile)
            Else
                ' A failed file normally just moves the loop on to the next file. Only a Cancel
                ' answer inside Archivate stops the loop, and the flag is reset so the next run
                ' starts clean.
                If (cancelArhivation) Then
                    cancelArhivation = False
                    Me.IsControlEnabled = True
                    Exit Sub
                End If

            End If
        Next
        Me.IsControlEnabled = True
    End Sub

    Public ReadOnly Property RestoreCommand As ICommand
        Get
            ' Restore works on the single selected file. The command is enabled only inside a
            ' device's archive folder, never at the root, and never for a file with ErrorAccess
            ' status.
            If _Restore Is Nothing Then _Restore = New UMRelayCommand(Me.GetType().Name, Sub() Restore(SelFile), Function()
                                                                                                     If SelFile IsNot Nothing Then
                                                                                                         If SelFile.Status = FileStatus.ErrorAccess Then
                                                                                                             Return False
                                                                                                         End If
                                                                                                     End If
                                                                                                     If SelDir Is Nothing OrElse SelDir.DirType = DirType.Root Then
                                                                                                         Return False
                                                                                                     End If
                                                                                                     If Not String.Equals(SelDir.DirName, ArchiveFolderName) Then
                                                                                                         Return False
                                                                                                     End If

                                                                                                     Return True
                                                                                                 End Function, NameOf(RestoreCommand))
            Return _Restore
        End Get
    End Property
    Private _Restore As ICommand

    ''' <summary>
    ''' Writes an archived file's stored bytes back to disk. The first prompt chooses the folder:
    ''' Yes for the input folder, No for the output folder, Cancel to abort. DefineRestoredFilePath
    ''' then picks a free file name. Refresh afterwards makes the new file appear in the list.
    ''' </summary>
    Private Sub Restore(selectedFile As Api.MobileSync.FileInfoExt)
        If (selectedFile Is Nothing) Then
            SelectFileMessage()
            Return
        End If
        UIServices.SetBusyState()
        Me.IsControlEnabled = False
        Dim returnedPath As String
        Select Case MessageBox.Show(MobileSyncStrings.MsgQstRestoreToInputOrOutput, MobileSyncStrings.MsgTitleMobileMonitor, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
            Case Windows.Forms.DialogResult.Yes
                returnedPath = DefineRestoredFilePath(selectedFile, InputFolderName)
            Case Windows.Forms.DialogResult.No
                returnedPath = DefineRestoredFilePath(selectedFile, OutputFolderName)
            Case Else
                Me.IsControlEnabled = True
                Return
        End Select
        ' FileMode.Create truncates an existing file. DefineRestoredFilePath has already deleted
        ' or avoided any earlier file at this path.
        Using fs = New FileStream(returnedPath, FileMode.Create, FileAccess.Write)
            ' Writes FileSize bytes from the start of the buffer returned by the device data.
            fs.Write(selectedFile.DeviceData.FileDataRead(), 0, selectedFile.DeviceData.FileSize)
            fs.Flush()
            fs.Close()
        End Using
        Dim restoredFile = New FileInfoExt(selectedFile.DeviceName, New FileInfo(returnedPath), FileStatus.Restored, RootDirPath)
        restoredFile.ImportedDate = selectedFile.ImportedDate
        Refresh()
        Me.IsControlEnabled = True
    End Sub

    Public ReadOnly Property DeleteCommand As ICommand
        Get
            ' Unlike the other file commands, deletion is allowed in any folder, including the
            ' root and archive views. Only a selected file with ErrorAccess status disables it.
            If _Delete Is Nothing Then _Delete = New UMRelayCommand(Of Object)(Me.GetType().Name, Sub(selFiles) Delete(MobileMngr.GetListOfFileInfoExt(CType(selFiles, IList))), Function()
                                                                                                                                                                                      If SelFile IsNot Nothing Then
                                                                                                                                                                                          If SelFile.Status = FileStatus.ErrorAccess Then
                                                                                                                                                                                              Return False
                                                                                                                                                                                          End If
                                                                                                                                                                                      End If
                                                                                                                                                                                      Return True
                                                                                                                                                                                  End Function, NameOf(DeleteCommand))
            Return _Delete
        End Get
    End Property
    Private _Delete As ICommand

    ''' <summary>
    ''' A multi-file selection goes through DeleteMany. A single file uses the double-confirmation
    ''' path only when it sits in the input folder and is not Imported. Every other case gets a
    ''' single confirmation.
    ''' </summary>
    Private Sub Delete(selItms As List(Of FileInfoExt))
        If selItms Is Nothing Then
            SelectFileMessage()
            Return
        End If

        UIServices.SetBusyState()
        Me.IsControlEnabled = False
        If selItms.Count > 1 Then
            DeleteMany(selItms)
        Else
            Select Case selItms(0).DirName
                Case OutputFolderName
                    DeleteWithSmallWarning(selItms(0))
                Case InputFolderName
                    If Object.Equals(selItms(0).Status, FileStatus.Imported) Then
                        DeleteWithSmallWarning(selItms(0))
                    Else
                        DeleteWithHeavyWarning(selItms(0))
                    End If
                Case ArchiveFolderName
                    DeleteWithSmallWarning(selItms(0))
                Case Else
                    DeleteWithSmallWarning(selItms(0))
            End Select
        End If
        Me.IsControlEnabled = True
    End Sub

    Public ReadOnly Property CloseProgressWinCommand As ICommand
        Get
            If _CloseProgressWin Is Nothing Then _CloseProgressWin = New UMRelayCommand(Me.GetType().Name, AddressOf CloseProgressWin, Function() True, NameOf(CloseProgressWinCommand))
            Return _CloseProgressWin
        End Get
    End Property

    Private _CloseProgressWin As ICommand

    ''' <summary>
    ''' Closing the window raises its Closed event, and ProgressWindow_Closed then clears the field.
    ''' </summary>
    Private Sub CloseProgressWin()
        ProgressWindow.Close()
    End Sub

    <DisplayName("Importieren von Mobile")>
    Public ReadOnly Property ImportFromAllCommand As ICommand
        Get
            ' Always enabled. When no device is connected, GetConnectedDevices reports it at run
            ' time.
            If _ImportFromAll Is Nothing Then _ImportFromAll = New UMRelayCommand(Me.GetType().Name, AddressOf ImportFromAllAsync, Function() True, NameOf(ImportFromAllCommand))
            Return _ImportFromAll
        End Get
    End Property
    Private _ImportFromAll As ICommand
    <DisplayName("Export an alle Mobile")>
    Public ReadOnly Property ExportToAllCommand As ICommand
        Get
            If _ExportToAll Is Nothing Then _ExportToAll = New UMRelayCommand(Me.GetType().Name, AddressOf ExportToAllAsync, Function() True, NameOf(ExportToAllCommand))
            Return _ExportToAll
        End Get
    End Property
    Private _ExportToAll As ICommand

    Public ReadOnly Property ImportSelectedCommand As ICommand
        Get
            ' The command passes the current SelFile. It is disabled for a file with ErrorAccess
            ' status, when no directory is selected, at the root and in the archive folder. The
            ' export-file and copy commands below use the same rules.
            If _ImportSelected Is Nothing Then _ImportSelected = New UMRelayCommand(Me.GetType().Name, Sub() ImportSelected(SelFile),
                                                                                    Function()
                                                                                        If SelFile IsNot Nothing Then
                                                                                            If SelFile.Status = FileStatus.ErrorAccess Then
                                                                                                Return False
                                                                                            End If
                                                                                        End If
                                                                                        If SelDir Is Nothing OrElse SelDir.DirType = DirType.Root Then
                                                                                            Return False
                                                                                        End If
                                                                                        If String.Equals(SelDir.DirName, ArchiveFolderName) Then
                                                                                            Return False
                                                                                        End If
                                                                                        Return True
                                                                                    End Function, NameOf(ImportSelectedCommand))
            Return _ImportSelected
        End Get
    End Property
    Private _ImportSelected As ICommand


    Public ReadOnly Property CreateExportFileCommand As ICommand
        Get
            If _CreateExportFile Is Nothing Then _CreateExportFile = New UMRelayCommand(Me.GetType().Name, AddressOf CreateExportFileAsync,
                                                                                        Function()
                                                                                            If SelFile IsNot Nothing Then
                                                                                                If SelFile.Status = FileStatus.ErrorAccess Then
                                                                                                    Return False
                                                                                                End If
                                                                                            End If
                                                                                            If SelDir Is Nothing OrElse SelDir.DirType = DirType.Root Then
                                                                                                Return False
                                                                                            End If
                                                                                            If String.Equals(SelDir.DirName, ArchiveFolderName) Then
                                                                                                Return False
                                                                                            End If
                                                                                            Return True
                                                                                        End Function, NameOf(CreateExportFileCommand))
            Return _CreateExportFile
        End Get
    End Property
    Private _CreateExportFile As ICommand
    <DisplayName("Auf Mobile kopieren")>
    Public ReadOnly Property CopyToDeviceCommand As ICommand
        Get
            If _CopyToDevice Is Nothing Then _CopyToDevice = New UMRelayCommand(Me.GetType().Name, Sub() CopyToDeviceAsync(SelFile),
                                                                                Function()
                                                                                    If SelFile IsNot Nothing Then
                                                                                        If SelFile.Status = FileStatus.ErrorAccess Then
                                                                                            Return False
                                                                                        End If
                                                                                    End If
                                                                                    If SelDir Is Nothing OrElse SelDir.DirType = DirType.Root Then
                                                                                        Return False
                                                                                    End If
                                                                                    If String.Equals(SelDir.DirName, ArchiveFolderName) Then
                                                                                        Return False
                                                                                    End If

                                                                                    Return True
                                                                                End Function, NameOf(CopyToDeviceCommand))
            Return _CopyToDevice
        End Get
    End Property
    Private _CopyToDevice As ICommand
    <DisplayName("Von Mobile kopieren")>
    Public ReadOnly Property CopyFromDeviceCommand As ICommand
        Get
            If _CopyFromDevice Is Nothing Then _CopyFromDevice = New UMRelayCommand(Me.GetType().Name, AddressOf CopyFromDevice,
                                                                                    Function()
                                                                                        If SelFile IsNot Nothing Then
                                                                                            If SelFile.Status = FileStatus.ErrorAccess Then
                                                                                                Return False
                                                                                            End If
                                                                                        End If
                                                                                        If SelDir Is Nothing OrElse SelDir.DirType = DirType.Root Then
                                                                                            Return False
                                                                                        End If
                                                                                        If String.Equals(SelDir.DirName, ArchiveFolderName) Then
                                                                                            Return False
                                                                                        End If
                                                                                        Return True
                                                                                    End Function, NameOf(CopyFromDeviceCommand))
            Return _CopyFromDevice
        End Get
    End Property
    Private _CopyFromDevice As ICommand

    ''' <summary>
    ''' SelFile is set to the copied file before Refresh. Refresh captures that selection and
    ''' re-selects the reloaded entry by name, so the new file ends up highlighted.
    ''' </summary>
    Private Sub CopyFromDevice()
        UIServices.SetBusyState()
        Me.IsControlEnabled = False
        Dim resultFile = CopyFilesFromDevice(SelDir)
        If resultFile IsNot Nothing Then
            Me.SelFile = resultFile
            Me.Refresh()
        End If
        Me.IsControlEnabled = True
    End Sub

#End Region

#Region "PropertyChanged"
    ''' <summary>
    ''' For a change of SelDir, the override runs the manager's clean-up first. For the archive
    ''' folder it then runs any pending Refresh and loads the archive history only once per
    ''' directory object, using the IsLoaded flag. Finally it installs a new filter. The lambda
    ''' reads SelDir each time it runs, and assigning Filter refreshes the view. For a change of
    ''' IsControlEnabled, the progress window can be closed only while the controls are enabled. The
    ''' base call comes last so that listeners see the updated state.
    ''' </summary>
    Protected Overrides Sub OnPropertyChanged(<CallerMemberName> Optional propertyName As String = Nothing)
        Select Case propertyName
            Case NameOf(SelDir)
                MobileMngr.CleanUpСompleted()
                ' Compares with the literal "Archive" here, while the commands compare with
                ' ArchiveFolderName.
                If SelDir IsNot Nothing AndAlso String.Equals(SelDir.DirName, "Archive") Then
                    If mustRefresh Then
                        Me.Refresh()
                        mustRefresh = False
                    End If
                    If SelDir.IsLoaded = False Then
                        UIServices.SetBusyState()
                        MobileMngr.LoadHistory(SelDir, FileListInternal)
                        SelDir.IsLoaded = True
                    End If
                End If
                Dim filterPredicate As Predicate(Of Object) = Function(item) (MobileMngr.FilterFiles(SelDir, item))
                Me.FileListView.Filter = filterPredicate
            Case NameOf(IsControlEnabled)
                If ProgressWindow IsNot Nothing Then
                    ProgressWindow.CanClose = IsControlEnabled
                End If
        End Select
        MyBase.OnPropertyChanged(propertyName)
    End Sub
#End Region

#Region "Import Methods"
    ''' <summary>
    ''' Async Sub, so the command returns at the first Await while the import continues. The
    ''' controls stay disabled until the import result has been reported. A result value not listed
    ''' here shows no message.
    ''' </summary>
    Private Async Sub ImportSelected(selectedFile As FileInfoExt)
        If selectedFile Is Nothing Then
            SelectFileMessage()
            Exit Sub
        End If

        UIHelper.SetWaitCursor()
        Me.IsControlEnabled = False
        Dim result = Await MobileMngr.ImportMobileFileAsync(selectedFile)
        Select Case result
            Case Api.MobileSync.MobileFileImportResult.Imported
                MessageBox.Show(String.Format(Api.MobileSync.MobileSyncStrings.MsgFileImported, selectedFile.FileName), MobileSyncStrings.MsgTitleMobileMonitor, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Case Api.MobileSync.MobileFileImportResult.FileNotDb3
                MessageBox.Show(Api.MobileSync.MobileSyncStrings.MsgSelectDb3File, MobileSyncStrings.MsgTitleMobileMonitor, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Case Api.MobileSync.MobileFileImportResult.NoDataName
                MessageBox.Show(Api.MobileSync.MobileSyncStrings.MsgNoDevNameInImportFile, MobileSyncStrings.MsgTitleMobileMonitor, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Case Api.MobileSync.MobileFileImportResult.NoDataFound
                MessageBox.Show(Api.MobileSync.MobileSyncStrings.MsgMobileImportNoDataFound, MobileSyncStrings.MsgTitleMobileMonitor, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Case Api.MobileSync.MobileFileImportResult.ErrorOnImport
                MessageBox.Show(Api.MobileSync.MobileSyncStrings.ErrFileNotImported, MobileSyncStrings.MsgTitleMobileMonitor, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Select

        Me.IsControlEnabled = True
        UIHelper.RemoveWaitCursor()
    End Sub

    ''' <summary>
    ''' Repeats the CanExecute checks on directory and root. A created file is followed by Refresh
    ''' so it shows up in the list. Both branches re-enable the controls and reset the cursor.
    ''' </summary>
    Private Async Sub CreateExportFileAsync()
        If SelDir Is Nothing OrElse SelDir.DirType = DirType.Root Then
            Return
        End If
        UIHelper.SetWaitCursor()
        Me.IsControlEnabled = False
        Dim result = Await CreateMobileFileAsync(SelDir)
        If result Is Nothing Then
            MessageBox.Show(String.Format(Api.MobileSync.MobileSyncStrings.ErrExportFileNotCreated, SelDir.DeviceName), MobileSyncStrings.MsgTitleMobileMonitor, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.IsControlEnabled = True
            UIHelper.RemoveWaitCursor()
        Else
            MessageBox.Show(MobileSyncStrings.MsgCreatedExportFile, MobileSyncStrings.MsgTitleMobileMonitor, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Me.Refresh()
            Me.IsControlEnabled = True
            UIHelper.RemoveWaitCursor()
        End If
    End Sub
#End Region

#Region "CopyToDevice Method"
    ''' <summary>
    ''' Keeps the controls disabled and the wait cursor on until the whole copy, including any
    ''' extra-check dialogs, has finished.
    ''' </summary>
    Private Async Sub CopyToDeviceAsync(selectedFile As FileInfoExt)
        If selectedFile Is Nothing Then
            SelectFileMessage()
            Return
        End If
        UIHelper.SetWaitCursor()
        Me.IsControlEnabled = False
        Await CopyFileToDeviceAsync(selectedFile)
        UIHelper.RemoveWaitCursor()
        Me.IsControlEnabled = True
    End Sub

    ''' <summary>
    ''' Maps the manager's copy outcome to a message and a Boolean. CheckOtherFiles means the device
    ''' folder needs the user's decision about existing files, which is handed to
    ''' CopyToDevExtraCheckAsync. Errors from the drive library are logged and reported, and the
    ''' method returns False.
    ''' </summary>
    Private Async Function CopyFileToDeviceAsync(selectedFile As FileInfoExt) As Task(Of Boolean)
        If selectedFile Is Nothing Then Throw New ArgumentNullException(NameOf(selectedFile))
        Log.Trace(vbCrLf)
        Log.Trace($"Started copy ""{selectedFile.FileName}"" to ""{selectedFile.DeviceName}""")
        Try
            Select Case Await MobileMngr.CopyToDeviceAsync(selectedFile, 100)
                Case CopyToDev.Copied
                    MessageBox.Show(String.Format(Api.MobileSync.MobileSyncStrings.MsgSuccessCopyToDev, selectedFile.FileInfo.Name), MobileSyncStrings.MsgTitleMobileMonitor, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return True
                Case CopyToDev.NoDevFound
                    MessageBox.Show(String.Format(MobileSyncStrings.MsgConnectedDeviceNotFound, selectedFile.DeviceName), MobileSyncStrings.MsgTitleMobileMonitor, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return False
                Case CopyToDev.IncorrectDestFolder
                    MessageBox.Show(Api.MobileSync.MobileSyncStrings.ErrDestFolderNotFound, MobileSyncStrings.MsgTitleMobileMonitor, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return False
                Case CopyToDev.CheckOtherFiles
                    If Await CopyToDevExtraCheckAsync(selectedFile) Then
                        Return True
                    Else
                        Return False
                    End If
                Case CopyToDev.NoSrcFile
                    MessageBox.Show(Api.MobileSync.MobileSyncStrings.ErrSrcFileNotFound, MobileSyncStrings.MsgTitleMobileMonitor, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return False
                Case CopyToDev.ErrorOnCopy
                    MessageBox.Show(Api.MobileSync.MobileSyncStrings.ErrFileNotCopied, MobileSyncStrings.MsgTitleMobileMonitor, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return False
                Case Else
                    Return False
            End Select
        Catch ex As Exception
            Log.Error(Api.MobileSync.MobileSyncStrings.ErrInExternalDriveLib, ex)
            MessageBox.Show(Api.MobileSync.MobileSyncStrings.ErrInExternalDriveLib, MobileSyncStrings.MsgTitleMobileMonitor, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Finds the connected portable drive for the file's device and its fixed SQLite folder, then
    ''' asks whether to delete all files already in that folder. Yes deletes them before copying. No
    ''' keeps them, and if one has the same name, sends a renamed temporary copy instead. Returns
    ''' False only when the drive, folder or source cannot be resolved, or on Cancel.
    ''' </summary>
    Private Async Function CopyToDevExtraCheckAsync(selectedFile As FileInfoExt) As Task(Of Boolean)
        Log.Trace(vbCrLf)
        Log.Trace("Extra check before copy file to device.")
        ' Unlike CopyFilesFromDevice, this lookup also requires the drive type to be portable.
        Dim device = Drives.Where(Function(itm) (itm.friendly_name = selectedFile.DeviceName _
                                                 AndAlso ExternalDriveLib.interfaces.drive_type_os.is_portable(itm.type))).FirstOrDefault()
        If device Is Nothing Then
            Return False
        End If

        Dim folder As ExternalDriveLib.interfaces.IFolder = device.parse_folder(device.root_name + "/Phone/Documents/SQLite")
        If folder Is Nothing Then Return False
        Dim devFile = ExternalDriveLib.drive_root.inst.parse_file(selectedFile.FileInfo.FullName)
        If devFile Is Nothing Then Return False
        Dim result = MessageBox.Show(MobileSyncStrings.MsgQstDeleteAllExistingFiles, MobileSyncStrings.MsgTitleMobileMonitor, MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation)
        Select Case result

            Case Windows.Forms.DialogResult.Yes
                For Each fileToDel In folder.files
                    fileToDel.delete_sync()
                Next
            Case Windows.Forms.DialogResult.No
                Dim filesWithTheSameName = folder.files.Where(Function(itm) String.Equals(itm.name, selectedFile.FileName)).ToList()
                If filesWithTheSameName.Count > 0 Then
                    Dim fileTmpPath As String = Path.GetTempPath() + "AtMobile"
                    If Not Directory.Exists(fileTmpPath) Then
                        Directory.CreateDirectory(fileTmpPath)
                    End If
                    ' GetTempPath ends with a directory separator, so plain concatenation builds a
                    ' valid path. For example, "data.db3" with one matching file on the device
                    ' becomes "<temp>AtMobile\data (1).db3", and that copy is the one sent to the
                    ' device.
                    Dim fullPath = Path.GetTempPath() + "AtMobile\" &
                        Path.GetFileNameWithoutExtension(selectedFile.FileName) & " (" & filesWithTheSameName.Count.ToString & ")" & Path.GetExtension(selectedFile.FileName)
                    ' The last argument overwrites a leftover temporary file from an earlier run.
                    File.Copy(selectedFile.FileInfo.FullName, fullPath, True)
                    devFile = ExternalDriveLib.drive_root.inst.parse_file(fullPath)
                End If
            Case Windows.Forms.DialogResult.Cancel
                Log.Trace("User canceled copy process.")
                Return False
        End Select
        Log.Trace($"Started copy file ""{selectedFile.FileInfo.FullName}"" to ""{folder.full_path}""")
        ' Task.Run unwraps the task returned by the lambda, so this Await waits until the device
        ' copy has finished, not only until it has started.
        Await Task.Run(Function() MobileMngr.CopyToDeviceAsync(devFile, folder.full_path))
        MessageBox.Show(String.Format(Api.MobileSync.MobileSyncStrings.MsgSuccessCopyToDev, selectedFile.FileInfo.Name), MobileSyncStrings.MsgTitleMobileMonitor, MessageBoxButtons.OK, MessageBoxIcon.Information)
        Log.Trace(String.Format(Api.MobileSync.MobileSyncStrings.MsgSuccessCopyToDev, selectedFile.FileInfo.Name))
        Return True
    End Function

    ''' <summary>
    ''' Asks the manager to build an export file for a device directory, then moves it from its
    ''' temporary location into that directory. Returns Nothing for the root, for a missing
    ''' directory, or when the manager produced no file.
    ''' </summary>
    Private Async Function CreateMobileFileAsync(selectedDir As DirectoryInfoExt) As Task(Of FileInfoExt)
        If selectedDir Is Nothing OrElse selectedDir.DirType = DirType.Root Then
            Return Nothing
        End If
        Log.Trace(vbCrLf)
        Log.Trace($"Start to create mobile file for ""{selectedDir.DeviceName}"", from dir ""{selectedDir.DirName}""")

        Dim mobSync As FileInfoExt = Await MobileMngr.CreateMobileFileAsync(selectedDir)
        If (mobSync Is Nothing) Then
            Log.Error("File was not created. Check mobSync.ExportAsync.")
            Return Nothing
        Else
            selectedDir.CopyFileFromTemp(mobSync.FileInfo.FullName)
            Log.Info("New file is created in output folder.")
            Return mobSync
        End If
    End Function

    ''' <summary>
    ''' Imports from every connected device while the progress window shows the reports that come
    ''' through mobileProgress. Controls are re-enabled only after the import finishes, which also
    ''' allows the progress window to close. If no device is connected, GetConnectedDevices has
    ''' already re-enabled the controls, so only the cursor is reset here.
    ''' </summary>
    Private Async Sub ImportFromAllAsync()
        UIHelper.SetWaitCursor()
        Me.IsControlEnabled = False
        Dim tmpSelectedDevices As IEnumerable(Of DirectoryInfoExt) = GetConnectedDevices()
        If tmpSelectedDevices IsNot Nothing Then
            OpenProgressWindow()
            Await MobileMngr.StartImportAllAsync(tmpSelectedDevices)
            Me.IsControlEnabled = True
            UIHelper.RemoveWaitCursor()
        Else
            UIHelper.RemoveWaitCursor()
        End If
    End Sub

    ''' <summary>
    ''' Mirrors ImportFromAllAsync for exporting to every connected device, with the same rules for
    ''' progress window, controls and cursor.
    ''' </summary>
    Private Async Sub ExportToAllAsync()
        UIHelper.SetWaitCursor()
        Me.IsControlEnabled = False

        Dim tmpSelectedDevices As IEnumerable(Of DirectoryInfoExt) = GetConnectedDevices()
        If tmpSelectedDevices IsNot Nothing Then
            OpenProgressWindow()

            Await MobileMngr.StartExportAllAsync(tmpSelectedDevices)
            Me.IsControlEnabled = True
            UIHelper.RemoveWaitCursor()
        Else
            UIHelper.RemoveWaitCursor()
        End If
    End Sub

#End Region

End Class
