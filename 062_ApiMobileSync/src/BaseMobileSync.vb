Imports System.IO
Imports Api.ContainersCleaning
Imports Api.TechnicalData
Imports Ixtelix.Tasks

''' <summary>
''' Base of the device file export and import: the application with its managers, the device, the
''' path of the device's SQLite file and the transfer protocol (DBLog).
''' </summary>
Public MustInherit Class BaseMobileSync

    Private ReadOnly _application As Common.IApplication
    Private _progress As IProgress(Of ProgressInfo)

    Protected Sub New(application As Common.IApplication)
        If application Is Nothing Then Throw New ArgumentNullException(NameOf(application))
        _application = application
    End Sub

    Protected Sub New(application As Common.IApplication, device As Device)
        Me.New(application)
        Me.Device = device
    End Sub

    Public ReadOnly Property Application As Common.IApplication
        Get
            Return _application
        End Get
    End Property

    Public Property Device As Device

    ''' <summary>
    ''' The folder of the device file.
    ''' </summary>
    Public Property DbDir As String

    Public Property DbFileName As String

    ''' <summary>
    ''' DbDir and DbFileName joined; empty while one of them is blank.
    ''' </summary>
    Public ReadOnly Property DbFilePath As String
        Get
            If String.IsNullOrWhiteSpace(DbDir) OrElse String.IsNullOrWhiteSpace(DbFileName) Then Return ""
            Return Path.Combine(DbDir, DbFileName)
        End Get
    End Property

    Protected ReadOnly Property ContainersCleaningManager As ContainersCleaningManager
        Get
            Return DirectCast(Application.ContainersCleaningManager, ContainersCleaningManager)
        End Get
    End Property

    Protected ReadOnly Property TechnicalDataManager As TechnicalDataManager
        Get
            Return DirectCast(Application.TechnicalDataManager, TechnicalDataManager)
        End Get
    End Property

    ''' <summary>
    ''' The logger of the transfer; the first use after a saved protocol opens a new one.
    ''' </summary>
    Protected ReadOnly Property DBLog As DBLogger
        Get
            DBLogger.Log.InitNewProtocol(TechnicalDataManager, ProtcolTypeCode.MobileTransfer, MobileSyncStrings.LogProtTitleTransfer)
            Return DBLogger.Log
        End Get
    End Property

    ''' <summary>
    ''' The device name followed by the date and time (14 digits, which the import drops again to
    ''' find the device), e.g. "Scanner120240131143000.db3".
    ''' </summary>
    Public Sub CreateNewFileName()
        DbFileName = Device.DeviceName & Now.ToString("yyyyMMddHHmmss") & ".db3"
    End Sub

    ''' <summary>
    ''' The receiver of the progress; told which device is being handled.
    ''' </summary>
    Protected Sub SetProgress(progress As IProgress(Of ProgressInfo))
        _progress = progress
        _progress?.Report(New ProgressInfo(Device?.DeviceName, -1, "", -1, -1, True, True))
    End Sub

End Class
