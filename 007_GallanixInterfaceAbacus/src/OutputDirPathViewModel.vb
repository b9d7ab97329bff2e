' Keeps an output folder path for data binding, saves it to application settings whenever it
' changes, and offers a command that lets the user pick the folder in a folder-picker dialog. The
' constructor loads the last saved folder through the property setter. The setter raises the
' change notifications, and the overridden notification handler writes the new path to settings
' before passing it on to the base class.
Imports Ixtelix.Windows.Controls.Core
Imports Microsoft.WindowsAPICodePack.Dialogs
Imports System.IO
Imports System.Windows
Imports System.Windows.Input
Public Class OutputDirPathViewModel
    Inherits ViewModelBase

    Public Sub New()
        Me.DirPath = My.Settings.LastSelectedDir
    End Sub
    Private _DirPath As String
    Public Property DirPath As String
        Get
            Return Me._DirPath
        End Get
        Set(ByVal value As String)
            ' Assigning the same path raises no notifications and writes nothing to settings.
            If (Not Object.Equals(Me._DirPath, value)) Then
                Me.OnPropertyChanging(NameOf(DirPath))
                Me._DirPath = value
                Me.OnPropertyChanged(NameOf(DirPath))
            End If
        End Set
    End Property

    Protected Overrides Sub OnPropertyChanged(<System.Runtime.CompilerServices.CallerMemberName> Optional ByVal propertyName As String = Nothing)
        ' Blank property names return early, so the base class is never notified for them.
        If (String.IsNullOrWhiteSpace(propertyName)) Then Return
        Select Case propertyName
            Case NameOf(DirPath)
                My.Settings.LastSelectedDir = DirPath
                My.Settings.Save()
        End Select

        MyBase.OnPropertyChanged(propertyName)
    End Sub

    Private _SelectFolder As ICommand
    Public ReadOnly Property SelectFolderCommand As ICommand
        Get
            ' The command is created once and cached; its can-execute check rejects a Nothing
            ' window.
            If (Me._SelectFolder Is Nothing) Then Me._SelectFolder = New RelayCommand(Of Window)(Sub(win As Window) Me.SelectFolder(win),
                                          Function(win As Window) win IsNot Nothing)
            Return Me._SelectFolder
        End Get
    End Property

    Private Sub SelectFolder(win As Window)
        Try
            Dim initDir As String
            ' A missing or deleted saved folder falls back to the user's Documents folder.
            If String.IsNullOrWhiteSpace(My.Settings.LastSelectedDir) OrElse Not Directory.Exists(My.Settings.LastSelectedDir) Then
                initDir = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
            Else
                initDir = My.Settings.LastSelectedDir
            End If

            Using cofd = New CommonOpenFileDialog With {
                .Title = "Bitte wählen Sie einen Ordner aus",
                .EnsureFileExists = False,
                .EnsurePathExists = True,
                .IsFolderPicker = True,
                .InitialDirectory = initDir
            }

            ' Cancelling leaves the settings and DirPath unchanged.
            If cofd.ShowDialog(win) = CommonFileDialogResult.Ok Then
                My.Settings.LastSelectedDir = cofd.FileName
                My.Settings.Save()
                Me.DirPath = cofd.FileName
            End If
            End Using
        Catch ex As Exception
            ' Any failure is shown to the user instead of being propagated.
            MsgBox($"Eine Exeption wurde ausgelöst:" _
                        & vbCrLf _
                        & ex.Message)
        End Try
    End Sub

End Class
