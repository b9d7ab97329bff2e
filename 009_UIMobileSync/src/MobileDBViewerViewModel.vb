' View model for choosing a mobile SQLite database file. The selected path is stored in a shared
' SQLite database manager instance rather than in this class. The command opens a file dialog and
' saves the choice to user settings. It then assigns the path, which raises change notifications
' for both the path and the manager.
Imports Api.SQLiteDB
Imports Ixtelix.Windows.Controls.Core
Imports Ixtelix.UserManagement.Api
Imports Microsoft.Win32
Imports System.IO
Imports System.Environment
Imports System.Windows.Input
Public Class MobileDBViewerViewModel
    Inherits ViewModelBase


#Region "Variables"

    Private _Manager As SqLiteDbManager = SqLiteDbManager.CreateInstance

    Private _SelectMobileDB As ICommand


#End Region

#Region "ctor"

    ''' <summary>
    ''' Restores the last chosen path from user settings, and the setter passes it on to the
    ''' manager.
    ''' </summary>
    Public Sub New()
        PathToSqLiteDB = My.Settings.LastMobilePathViewer
    End Sub

#End Region

#Region "Properties"


    Public ReadOnly Property Manager As SqLiteDbManager
        Get
            Return _Manager
        End Get
    End Property

    ''' <summary>
    ''' Raising the change for Manager as well lets bindings on the manager's own members refresh
    ''' after the path changes.
    ''' </summary>
    Public Property PathToSqLiteDB As String
        Get
            Return Manager.SqLiteDbPath
        End Get
        Set
            ' String.Equals uses an ordinal comparison, so setting the same path raises no
            ' notifications.
            If Not String.Equals(Manager.SqLiteDbPath, value) Then
                OnPropertyChanging(NameOf(PathToSqLiteDB))
                Manager.SqLiteDbPath = value
                OnPropertyChanged(NameOf(PathToSqLiteDB))
                OnPropertyChanged(NameOf(Manager))
            End If
        End Set
    End Property

    Public ReadOnly Property SelectMobileDBCommand As ICommand
        Get
            If _SelectMobileDB Is Nothing Then
                ' The command is created once on first access and reused, and it can always
                ' execute.
                _SelectMobileDB = New UMRelayCommand(Me.GetType.Name, Sub() SelectMobileDB(), Function() True, NameOf(SelectMobileDBCommand))
            End If
            Return _SelectMobileDB
        End Get
    End Property

    Private Sub SelectMobileDB()
        Dim openFileDialog As OpenFileDialog = New OpenFileDialog()
        With openFileDialog
            .Title = "Mobile DB wählen..."
            .Filter = "SQLite File (*.db3)|*.db3"
            ' The dialog reopens at the last file only if that file still exists; otherwise it
            ' starts in the user's documents folder.
            If Not String.IsNullOrWhiteSpace(My.Settings.LastMobilePathViewer) AndAlso File.Exists(My.Settings.LastMobilePathViewer) Then
                .InitialDirectory = Path.GetDirectoryName(My.Settings.LastMobilePathViewer)
                .FileName = Path.GetFileName(My.Settings.LastMobilePathViewer)
            Else
                .InitialDirectory = Environment.GetFolderPath(SpecialFolder.Personal)
            End If
        End With
        ' If the dialog is cancelled, the result is False, and the settings and path stay
        ' unchanged.
        If openFileDialog.ShowDialog().GetValueOrDefault() Then
            ' The choice is saved before it is applied, so the constructor restores it on the next
            ' start.
            My.Settings.LastMobilePathViewer = openFileDialog.FileName
            My.Settings.Save()
            PathToSqLiteDB = openFileDialog.FileName
        End If
    End Sub

#End Region

End Class
