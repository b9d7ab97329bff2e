Imports System.IO
Imports Ixtelix.UserManagement.Api
Imports Microsoft.Win32
Imports Ixtelix.Windows.Controls.Core
Imports Ixtelix.DBExpImp.Api
Imports System.Windows
Imports System.Windows.Input
Imports System.ComponentModel

''' <summary>
''' Backs the import/export dialog. It holds the archive path, the mode flags and an optional group
''' filter, and passes the chosen operation with these values to DBExpImpHelper.
''' </summary>
Public Class ImpExpViewModel
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Default file name offered in both the save and the open dialog; the user may pick any other
    ''' name.
    ''' </summary>
    Private Const ImpExpFileName As String = "UMtbls.zip"

    ''' <summary>
    ''' Starts as the folder stored in settings and only becomes a full file path once a file is
    ''' picked in BrowseImpExpFile.
    ''' </summary>
    Private _impExpFilePath As String
    ''' <summary>
    ''' IsExport and IsImport are separate flags; the constructor starts in import mode (IsImport
    ''' True, IsExport False), and no code here forces exactly one of them to be set.
    ''' </summary>
    Private _isExport As Boolean
    Private _isImport As Boolean
    Private _isFilteredByGrp As Boolean
    Private _selectedGroup As UMGroup

    Private _Manager As UserMngmtManager
    Public Sub New(manager As UserMngmtManager)
        _Manager = manager
        _impExpFilePath = UserManagementSettings.Default.ImpExpPath
        _isImport = True
        _isFilteredByGrp = False
    End Sub

    Public ReadOnly Property Manager As UserMngmtManager
        Get
            Return _Manager
        End Get
    End Property

    Public Property ImpExpFilePath As String
        Get
            Return _impExpFilePath
        End Get
        Set(value As String)
            ' Equality guard so that a binding writing back the same value raises no
            ' PropertyChanged.
            If Not Object.Equals(_impExpFilePath, value) Then
                _impExpFilePath = value
                OnPropertyChanged("ImpExpFilePath")
            End If
        End Set
    End Property

    Public Property IsExport As Boolean
        Get
            Return _isExport
        End Get
        Set(value As Boolean)
            If _isExport <> value Then
                _isExport = value
                OnPropertyChanged("IsExport")
            End If
        End Set
    End Property

    Public Property IsImport As Boolean
        Get
            Return _isImport
        End Get
        Set(value As Boolean)
            If _isImport <> value Then
                _isImport = value
                OnPropertyChanged("IsImport")
            End If
        End Set
    End Property

    Public Property SelectedGroup As UMGroup
        Get
            Return _selectedGroup
        End Get
        Set(value As UMGroup)
            If Not Object.Equals(_selectedGroup, value) Then
                _selectedGroup = value
                OnPropertyChanged("SelectedGroup")
            End If
        End Set
    End Property

    Public Property IsFilteredByGrp As Boolean
        Get
            Return _isFilteredByGrp
        End Get
        Set(value As Boolean)
            If _isFilteredByGrp <> value Then
                _isFilteredByGrp = value
                OnPropertyChanged("IsFilteredByGrp")
            End If
        End Set
    End Property

    Private _Close As ICommand
    Public ReadOnly Property CloseCommand As ICommand
        Get
            ' CanExecute only needs a non-null parameter; a parameter that is not a Window casts
            ' to Nothing and Close then returns without doing anything.
            If _Close Is Nothing Then _Close = New RelayCommand(Of Object)(Sub(win As Object) Close(TryCast(win, Window)), Function(win As Object) win IsNot Nothing)
            Return _Close
        End Get
    End Property

    Private Sub Close(win As Window)
        If win Is Nothing Then Return
        win.Close()
    End Sub

    Private _BrowseImpExpFile As ICommand
    Public ReadOnly Property BrowseImpExpFileCommand As ICommand
        Get
            ' The window parameter only gates CanExecute; BrowseImpExpFile receives it but does
            ' not use it.
            If _BrowseImpExpFile Is Nothing Then _BrowseImpExpFile = New RelayCommand(Of Window)(AddressOf BrowseImpExpFile, Function(win As Window) win IsNot Nothing)
            Return _BrowseImpExpFile
        End Get
    End Property

    Private Sub BrowseImpExpFile(win As Window)
        Dim startDir As String
        ' Start folder is the last folder saved in settings if it is set and still exists,
        ' otherwise the user's Documents folder (SpecialFolder.Personal).
        If _
            Not String.IsNullOrWhiteSpace(UserManagementSettings.Default.ImpExpPath) AndAlso
            Directory.Exists(UserManagementSettings.Default.ImpExpPath) Then
            startDir = UserManagementSettings.Default.ImpExpPath
        Else
            startDir = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
        End If
        ' The export and import checks are independent, so with both flags set the save dialog is
        ' shown first and then the open dialog.
        If IsExport Then
            Dim saveFD = New SaveFileDialog
            saveFD.Filter = "Zip Files|*.zip|All Files|*.*"
            saveFD.InitialDirectory = startDir
            saveFD.FileName = ImpExpFileName
            ' ShowDialog returns a nullable Boolean; in a VB If, Nothing (window closed) counts
            ' like False, so only a confirmed choice changes anything.
            If saveFD.ShowDialog Then
                ' Only the folder is persisted, and saved at once, so the next browse opens there;
                ' the full path goes to ImpExpFilePath.
                UserManagementSettings.Default.ImpExpPath = Path.GetDirectoryName(saveFD.FileName)
                UserManagementSettings.Default.Save()
                ImpExpFilePath = saveFD.FileName
            End If
        End If
        If IsImport Then
            Dim openFD = New OpenFileDialog
            openFD.Filter = "Zip Files|*.zip|All Files|*.*"
            openFD.InitialDirectory = startDir
            openFD.FileName = ImpExpFileName
            If openFD.ShowDialog Then
                UserManagementSettings.Default.ImpExpPath = Path.GetDirectoryName(openFD.FileName)
                UserManagementSettings.Default.Save()
                ImpExpFilePath = openFD.FileName
            End If
        End If
    End Sub

    Private _StartImpExpProcess As ICommand
    Public ReadOnly Property StartImpExpProcessCommand As ICommand
        Get
            ' Always executable: no check is made here that a file path has been chosen.
            If _StartImpExpProcess Is Nothing Then _StartImpExpProcess = New RelayCommand(AddressOf StartImpExpProcess, Function() True)
            Return _StartImpExpProcess
        End Get
    End Property

    Private Sub StartImpExpProcess()
        Dim Cap As String
        ' When both flags are set, the caption reads Import.
        If IsImport Then Cap = "Import" Else Cap = "Export"
        Dim Mr = MessageBox.Show(String.Format(UserManagementStrings.MsgProceedProcess, Cap), String.Format(UserManagementStrings.TitleProceedProcess, Cap), MessageBoxButton.YesNo, MessageBoxImage.Question)
        ' The box offers only Yes and No, so every result other than No continues.
        If Mr = MessageBoxResult.No Then Exit Sub
        ' Only export receives SelectedGroup and IsFilteredByGrp; import takes just the path, so
        ' the group filter has no effect on an import.
        If IsExport Then DBExpImpHelper.StartExport(Manager, ImpExpFilePath, SelectedGroup, IsFilteredByGrp)
        If IsImport Then DBExpImpHelper.StartImport(Manager, ImpExpFilePath)
    End Sub

    Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Mode rules run before the event is raised: turning the filter off clears SelectedGroup, and
    ''' switching import on turns the filter off. Nested setters raise their own events first, so
    ''' setting IsImport True while the filter is on raises SelectedGroup, then IsFilteredByGrp,
    ''' then IsImport.
    ''' </summary>
    Protected Overridable Sub OnPropertyChanged(propertyName As String)
        Select Case propertyName
            Case "IsFilteredByGrp"
                If Not IsFilteredByGrp Then
                    SelectedGroup = Nothing
                End If
            Case "IsImport"
                If IsImport Then
                    IsFilteredByGrp = False
                End If
        End Select
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

End Class
