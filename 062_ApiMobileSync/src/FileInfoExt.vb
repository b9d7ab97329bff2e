' Wraps the folders and files of the device sync tree as bindable view objects. DirectoryInfoExt
' is one node of the folder tree. When that folder sits on a network drive, the node maps its path
' to a local temp mirror, and it copies files between the root tree and that mirror by replacing
' the root path with the temp root. FileInfoExt describes one file, taken either from disk or from
' a stored DeviceData record, with its size in kilobytes and its folder path relative to the root.
' Most setters raise PropertyChanged only when the new value differs from the old one.
Imports System.IO
Imports System.Resources
Imports Api.TechnicalData
Imports Ixtelix.Core
Imports Ixtelix.Core.Extensions

''' <summary>
''' Информация о папке с учетом её расширения
''' </summary>
Public Class DirectoryInfoExt
    Implements ComponentModel.INotifyPropertyChanged

#Region "fields"
    Private _dirName As String
    Private _dirInfo As DirectoryInfo
    Private _subDirs As ObjectModel.ObservableCollection(Of DirectoryInfoExt)
    Private _deviceName As String
    Private _isLoaded As Boolean
    Private ReadOnly _dirType As DirType
    Private _isDevConected As Boolean
    ''' <summary>
    ''' Filled on the first read of IsNetwork and never reset, so the drive type of the first
    ''' DirInfo path is kept.
    ''' </summary>
    Private driveInfo As DriveInfo

#End Region

    ''' <summary>
    ''' A Root node always shows the fixed tree root caption. Other node types show the folder's own
    ''' name.
    ''' </summary>
    Sub New(dirInfo As DirectoryInfo, dirType As DirType, subDirs As ObjectModel.ObservableCollection(Of DirectoryInfoExt), deviceName As String)
        _dirInfo = dirInfo
        _dirType = dirType
        _subDirs = subDirs
        _deviceName = deviceName

        If dirType = DirType.Root Then
            _dirName = MobileSyncStrings.TreeRootName
        Else
            _dirName = dirInfo.Name
        End If

    End Sub

    ''' <summary>
    ''' Creates a node from a name only and leaves DirInfo unset. IsNetwork, FullName and the path
    ''' helpers all read DirInfo, so it must be assigned before they are used.
    ''' </summary>
    Sub New(dirName As String, dirType As DirType, subDirs As ObjectModel.ObservableCollection(Of DirectoryInfoExt), deviceName As String)
        _dirName = dirName
        _dirType = dirType
        _subDirs = subDirs
        _deviceName = deviceName
    End Sub

    Public Property DirName As String
        Get
            Return _dirName
        End Get
        Set(value As String)
            If _dirName <> value Then

                _dirName = value
                OnPropertyChanged("DirName")
            End If
        End Set
    End Property

    Public Property DirInfo As DirectoryInfo
        Get
            Return _dirInfo
        End Get
        Set(value As DirectoryInfo)
            If Not Object.Equals(_dirInfo, value) Then

                _dirInfo = value
                OnPropertyChanged("DirInfo")
            End If
        End Set
    End Property

    Public Property SubDirs As ObjectModel.ObservableCollection(Of DirectoryInfoExt)
        Get
            Return _subDirs
        End Get
        Set(value As ObjectModel.ObservableCollection(Of DirectoryInfoExt))
            _subDirs = value
        End Set
    End Property

    Public Property DeviceName As String
        Get
            Return _deviceName
        End Get
        Set(value As String)
            If _deviceName <> value Then

                _deviceName = value
                OnPropertyChanged("DeviceName")
            End If
        End Set
    End Property

    Public Property IsLoaded As Boolean
        Get
            Return _isLoaded
        End Get
        Set(value As Boolean)
            If _isLoaded <> value Then

                _isLoaded = value
                OnPropertyChanged("IsLoaded")
            End If
        End Set
    End Property

    Public ReadOnly Property DirType As DirType
        Get
            Return _dirType
        End Get
    End Property

    Public Property IsDevConected As Boolean
        Get
            Return _isDevConected
        End Get
        Set(value As Boolean)
            If _isDevConected <> value Then

                _isDevConected = value
                OnPropertyChanged("IsDevConected")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Reads the type of the drive that holds DirInfo, so a folder on a mapped network drive
    ''' reports True.
    ''' </summary>
    Public ReadOnly Property IsNetwork As Boolean
        Get
            If driveInfo Is Nothing Then
                driveInfo = New DriveInfo(Me.DirInfo.FullName)
            End If
            Return driveInfo.DriveType = System.IO.DriveType.Network
        End Get
    End Property

    ''' <summary>
    ''' A network folder resolves to the matching place under the local temp root. For example, with
    ''' root R:\Root and temp C:\Temp, R:\Root\Dev1\Input becomes C:\Temp\Dev1\Input. A network
    ''' folder outside the root becomes the temp root plus its own name. A local folder returns its
    ''' real path unchanged.
    ''' </summary>
    Public ReadOnly Property FullName As String
        Get
            If Me.IsNetwork Then
                If Not String.IsNullOrWhiteSpace(MobileMonitorManager.RootDirPath) AndAlso DirInfo.FullName.StartsWith(MobileMonitorManager.RootDirPath) Then
                    Return DirInfo.FullName.Replace(MobileMonitorManager.RootDirPath, MobileMonitorManager.GetRootTemp())
                Else
                    Return IO.Path.Combine(MobileMonitorManager.GetRootTemp(), DirInfo.Name)
                End If
            Else
                Return DirInfo.FullName
            End If

        End Get
    End Property

    ''' <summary>
    ''' Mirrors a file from the root tree into the temp tree at the same relative place. It returns
    ''' False when the file is missing, lies outside the root, or no temp root is set. It returns
    ''' True once the file is copied, or when source and target are the same path. The target folder
    ''' must already exist for File.Copy to succeed.
    ''' </summary>
    Public Function CopyFileToTemp(srcFilePath As String) As Boolean
        If String.IsNullOrWhiteSpace(srcFilePath) Then Throw New ArgumentNullException("fileName")

        'Если путь указывает на существующий файл
        If Not File.Exists(srcFilePath) Then Return False

        'Если muntROOT ваш файл не входит, то обработка не проиходит
        If Not srcFilePath.StartsWith(MobileMonitorManager.RootDirPath) Then Return False

        'Если нет папки для копирования!
        If String.IsNullOrWhiteSpace(MobileMonitorManager.GetRootTemp()) Then Return False

        'формируем путь в темп
        Dim destinationFilePath = srcFilePath.Replace(MobileMonitorManager.RootDirPath, MobileMonitorManager.GetRootTemp())

        ' If the replacement leaves the path unchanged, source and target are the same file, so
        ' nothing is copied.
        If String.Equals(srcFilePath, destinationFilePath) Then
            Return True
        End If

        ' File.Copy without the overwrite flag fails on an existing target, so an older copy is
        ' deleted first.
        If File.Exists(destinationFilePath) Then
            File.Delete(destinationFilePath)
        End If

        File.Copy(srcFilePath, destinationFilePath)
        Return True
    End Function

    ''' <summary>
    ''' Works in the reverse direction of CopyFileToTemp. It takes a file under the temp root and
    ''' writes it back to the same relative place under the root, with the same return values and
    ''' the same delete-before-copy step.
    ''' </summary>
    Public Function CopyFileFromTemp(srcFilePath As String) As Boolean
        If String.IsNullOrWhiteSpace(srcFilePath) Then Throw New ArgumentNullException("fileName")

        'Если путь указывает на существующий файл
        If Not File.Exists(srcFilePath) Then Return False

        'Если N:\\ ваш файл не входит, то обработка не проиходит
        If Not srcFilePath.StartsWith(MobileMonitorManager.GetRootTemp()) Then Return False

        'Если нет папки для копирования!
        If String.IsNullOrWhiteSpace(MobileMonitorManager.RootDirPath) Then Return False

        'формируем путь в темп
        Dim destinationFilePath = srcFilePath.Replace(MobileMonitorManager.GetRootTemp(), MobileMonitorManager.RootDirPath)

        If String.Equals(srcFilePath, destinationFilePath) Then
            Return True
        End If

        If File.Exists(destinationFilePath) Then
            File.Delete(destinationFilePath)
        End If

        File.Copy(srcFilePath, destinationFilePath)
        Return True
    End Function

    ''' <summary>
    ''' Finds the input folder for this node's device, whichever of the three device levels the node
    ''' is. A device folder, recognised by its name equalling DeviceName, gets the input name
    ''' appended. An input folder returns itself. An output folder has the folder name swapped, so
    ''' ...\Dev1\Output gives ...\Dev1\Input. Any other node gives an empty string. Since every path
    ''' comes from FullName, network folders resolve inside the temp mirror.
    ''' </summary>
    Public Function GetPathToInput() As String
        If String.Equals(Me.DirName, Me.DeviceName) Then
            'это папка девайс

            Return Path.Combine(FullName, DeviceExtension.InputFolderName)

        ElseIf String.Equals(Me.DirName, DeviceExtension.InputFolderName) Then
            'это папка Input

            Return FullName
        ElseIf String.Equals(Me.DirName, DeviceExtension.OutputFolderName) Then
            'это папка Output

            Return FullName.Replace(DeviceExtension.OutputFolderName, DeviceExtension.InputFolderName)

        End If
        Return ""
    End Function

    ''' <summary>
    ''' Does the same as GetPathToInput but for the output folder, with the same three cases and the
    ''' same empty result for other nodes.
    ''' </summary>
    Public Function GetPathToOuput() As String
        If String.Equals(Me.DirName, Me.DeviceName) Then
            'это папка девайс

            Return Path.Combine(FullName, DeviceExtension.OutputFolderName)

        ElseIf String.Equals(Me.DirName, DeviceExtension.OutputFolderName) Then

            'это папка Output
            Return FullName
        ElseIf String.Equals(Me.DirName, DeviceExtension.InputFolderName) Then
            'это папка Input

            Return FullName.Replace(DeviceExtension.InputFolderName, DeviceExtension.OutputFolderName)
        End If
        Return ""
    End Function

    ''' <summary>
    ''' A folder node is labelled with its device name in front, for example "Dev1 Input", so
    ''' same-named folders of different devices can be told apart. Other node types show just their
    ''' name.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim res = ""

        If Me.DirType = DirType.Folder Then
            res = Me.DeviceName & " " & Me.DirName
        Else
            res = Me.DirName
        End If

        Return res
    End Function

    Public Event PropertyChanged As ComponentModel.PropertyChangedEventHandler Implements ComponentModel.INotifyPropertyChanged.PropertyChanged

    Protected Overridable Sub OnPropertyChanged(propertyName As String)
        RaiseEvent PropertyChanged(Me, New ComponentModel.PropertyChangedEventArgs(propertyName))
    End Sub
End Class

''' <summary>
''' Информация о файле с учетом его расширения
''' </summary>
Public Class FileInfoExt
    Implements ComponentModel.INotifyPropertyChanged

#Region "fields"

    ''' <summary>
    ''' Start value of ImportedDate and ArchiveDate, used as the "not imported" date for files read
    ''' from disk.
    ''' </summary>
    Public Const DefaulfImportDate As Date = #1/1/1900#
    Public Shared ReadOnly RestoredFileLable As String = MobileSyncStrings.ConstRestoredFileLable

    Private _deviceName As String
    Private _type As FileType = FileType.None
    Private _status As FileStatus
    Private _importedDate As DateTime = DefaulfImportDate
    Private _errorText As String

    ''' <summary>
    ''' Является запиью больше о не текущем состоянии файлик
    ''' </summary>
    Private _IsHistory As Boolean

    Private _FileInfo As FileInfo
    Private _DeviceData As DeviceData
    Private _DirName As String
    Private _FileName As String
    Private _FileCreationTime As Date
    Private _FileLastWriteTime As Date
    ''' <summary>
    ''' Size in kilobytes, not bytes. See ConvertFileLength.
    ''' </summary>
    Private _FileLength As Double
    ''' <summary>
    ''' Folder path relative to the root, for example Dev1\Input.
    ''' </summary>
    Private _PartialPath As String
    ''' <summary>
    ''' Files read from disk keep the 1900 default. History entries take the record's value, which
    ''' may be Nothing.
    ''' </summary>
    Private _ArchiveDate As Date? = DefaulfImportDate

#End Region

#Region "constructor"
    ''' <summary>
    ''' Describes a file found on disk. The device name and status stay unset and the type stays
    ''' None. Metadata is copied into fields here, so later changes to the file on disk do not show
    ''' up in this object.
    ''' </summary>
    Public Sub New(fileInfo As FileInfo, rootDir As String)
        If fileInfo Is Nothing Then Throw New ArgumentNullException("fileInfo")

        If String.IsNullOrWhiteSpace(rootDir) Then Throw New ArgumentNullException("rootDir")

        _FileInfo = fileInfo

        ' Keeps only the last part of the containing folder's path, for example Input for
        ' R:\Root\Dev1\Input.
        _DirName = Path.GetFileName(fileInfo.DirectoryName)
        _FileName = fileInfo.Name
        _FileCreationTime = fileInfo.CreationTime
        _FileLastWriteTime = fileInfo.LastWriteTime
        _FileLength = ConvertFileLength(fileInfo.Length)
        _PartialPath = GetPartialPath(rootDir, fileInfo.DirectoryName)
    End Sub

    ''' <summary>
    ''' Takes the same snapshot as the disk-only constructor, plus the device name and status
    ''' supplied by the caller.
    ''' </summary>
    Public Sub New(deviceName As String, fileInfo As FileInfo, status As FileStatus, rootDir As String)
        If fileInfo Is Nothing Then Throw New ArgumentNullException("fileInfo")

        If String.IsNullOrWhiteSpace(rootDir) Then Throw New ArgumentNullException("rootDir")

        _deviceName = deviceName

        _status = status
        _FileInfo = fileInfo

        _DirName = Path.GetFileName(fileInfo.DirectoryName)
        _FileName = fileInfo.Name
        _FileCreationTime = fileInfo.CreationTime
        _FileLastWriteTime = fileInfo.LastWriteTime
        _FileLength = ConvertFileLength(fileInfo.Length)
        _PartialPath = GetPartialPath(rootDir, fileInfo.DirectoryName)
    End Sub

    ''' <summary>
    ''' Builds a history entry from a stored record instead of a file on disk. FileInfo stays
    ''' Nothing, IsHistory is True, and all file metadata comes from the record.
    ''' </summary>
    Public Sub New(deviceData As DeviceData, dirName As String, status As FileStatus)
        If deviceData Is Nothing Then Throw New ArgumentNullException("deviceData")

        _status = status
        _type = deviceData.FileType
        _deviceName = deviceData.Device.DeviceName
        ' A record with no import date gets Date's default value here, not DefaulfImportDate.
        _importedDate = deviceData.ImportDate.GetValueOrDefault()
        _IsHistory = True
        _DeviceData = deviceData

        _DirName = dirName
        _FileName = deviceData.FileName
        _FileCreationTime = deviceData.FileCreationDate
        _FileLastWriteTime = deviceData.FileEditedDate
        _FileLength = ConvertFileLength(deviceData.FileSize)
        ' Builds the device\folder shape that GetPartialPath gives for files two levels below the
        ' root. It reads DeviceName, so _deviceName must already be assigned earlier in this
        ' constructor.
        _PartialPath = DeviceName & "\" & dirName

        _ArchiveDate = deviceData.ArchiveDate
    End Sub

#End Region

#Region "properties"

    ''' <summary>
    ''' Является запиью о не текущем состоянии файлик
    ''' </summary>
    Public ReadOnly Property IsHistory As Boolean
        Get
            Return _IsHistory
        End Get
    End Property


    Public ReadOnly Property FileInfo As FileInfo
        Get
            Return _FileInfo
        End Get
    End Property

    Public ReadOnly Property DeviceData As DeviceData
        Get
            Return _DeviceData
        End Get
    End Property

    Public ReadOnly Property DirName As String
        Get
            Return _DirName
        End Get
    End Property

    Public ReadOnly Property FileName As String
        Get
            Return _FileName
        End Get
    End Property

    Public ReadOnly Property FileCreationTime As Date
        Get
            Return _FileCreationTime
        End Get
    End Property

    Public ReadOnly Property FileLastWriteTime As Date
        Get
            Return _FileLastWriteTime
        End Get
    End Property

    Public ReadOnly Property FileLength As Double
        Get
            Return _FileLength
        End Get
    End Property

    Public ReadOnly Property PartialPath As String
        Get
            Return _PartialPath
        End Get
    End Property

    Public ReadOnly Property ArchiveDate As Date?
        Get
            Return _ArchiveDate
        End Get
    End Property

    Public Property DeviceName As String
        Get
            Return _deviceName
        End Get
        Set(value As String)
            If Not Object.Equals(_deviceName, value) Then
                _deviceName = value
                OnPropertyChanged("DeviceName")
            End If
        End Set
    End Property

    Public Property Type As FileType
        Get
            Return _type
        End Get
        Set(value As FileType)
            If Not Object.Equals(_type, value) Then
                _type = value
                OnPropertyChanged("Type")
            End If
        End Set
    End Property

    Public Property Status As FileStatus
        Get
            Return _status
        End Get
        Set(value As FileStatus)
            If Not Object.Equals(_status, value) Then
                _status = value
                OnPropertyChanged("Status")
            End If
        End Set
    End Property

    Public Property ImportedDate As Date
        Get
            Return _importedDate
        End Get
        Set(value As Date)
            If Not Object.Equals(_importedDate, value) Then
                _importedDate = value
                OnPropertyChanged("ImportedDate")
            End If
        End Set
    End Property

    Public Property ErrorText As String
        Get
            Return _errorText
        End Get
        Set(value As String)
            If Not Object.Equals(_errorText, value) Then
                _errorText = value
                OnPropertyChanged("ErrorText")
            End If
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Cuts off the root plus one separator character. For example, root R:\Root with folder
    ''' R:\Root\Dev1\Input gives Dev1\Input. When the folder is the root itself or lies outside it,
    ''' the folder's parent is returned instead, so R:\Other\X gives R:\Other. A blank folder path
    ''' gives an empty string.
    ''' </summary>
    Private Shared Function GetPartialPath(rootDir As String, fullPath As String) As String
        If String.IsNullOrWhiteSpace(fullPath) Then Return ""
        If String.IsNullOrWhiteSpace(rootDir) Then Return Path.GetDirectoryName(fullPath)

        If fullPath.Length > rootDir.Length AndAlso fullPath.StartsWith(rootDir) Then
            Return fullPath.Substring(rootDir.Length + 1)
        Else
            Return Path.GetDirectoryName(fullPath)
        End If
    End Function

    ''' <summary>
    ''' Converts bytes to kilobytes rounded to three decimals. For example, 1536 bytes give 1.5 and
    ''' 1000 bytes give 0.977.
    ''' </summary>
    Private Function ConvertFileLength(length As Int64) As Double
        Return Math.Round(length / 1024, 3)
    End Function

    Public Overrides Function ToString() As String
        Return FileName
    End Function

    Public Event PropertyChanged As ComponentModel.PropertyChangedEventHandler Implements ComponentModel.INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Every change-raising setter in this class calls this with its property name as a string, so
    ''' renaming a property means updating that string as well.
    ''' </summary>
    Protected Overridable Sub OnPropertyChanged(propertyName As String)
        RaiseEvent PropertyChanged(Me, New ComponentModel.PropertyChangedEventArgs(propertyName))
    End Sub
End Class
