' Backs a settings screen whose four editable values are loaded from the application settings at
' construction and are written back and saved each time they change, through the overridden change
' notification. Each setter raises its changing and changed notifications only when the new value
' differs from the stored one. A command bound to a window opens a folder picker and assigns the
' chosen path to DirPath. CodePages supplies the installed text encodings from which
' ExportCodePage is chosen.
Imports Ixtelix.Core.Logging
Imports Ixtelix.Windows.Controls.Core
Imports System.Windows

Public Class GalrolorSettingsViewModel
    Inherits Ixtelix.Windows.Controls.Core.ViewModelBase

    Public Sub New()
        ' These assignments go through the setters, so each loaded value that differs from the
        ' field's default triggers OnPropertyChanged, which writes it back and calls Save again.
        DirPath = My.Settings.LastSelectedDir
        DebtorAccount = My.Settings.DebtorAccount
        CostCenter = My.Settings.CostCenter
        ExportCodePage = My.Settings.ExportCodePage

    End Sub

    Private _DirPath As String
    Public Property DirPath() As String
        Get
            Return _DirPath
        End Get
        Set(ByVal value As String)
            ' Object.Equals tolerates Nothing on either side; an unchanged value skips both
            ' notifications and the settings save.
            If Not Object.Equals(_DirPath, value) Then
                OnPropertyChanging("DirPath")
                _DirPath = value
                OnPropertyChanged("DirPath")
            End If
        End Set
    End Property

    Private _DebtorAccount As String
    Public Property DebtorAccount() As String
        Get
            Return _DebtorAccount
        End Get
        Set(ByVal value As String)
            If Not Object.Equals(_DebtorAccount, value) Then
                OnPropertyChanging("DebtorAccount")
                _DebtorAccount = value
                OnPropertyChanged("DebtorAccount")
            End If
        End Set
    End Property
    Private _CostCenter As String
    Public Property CostCenter() As String
        Get
            Return _CostCenter
        End Get
        Set(ByVal value As String)
            If Not Object.Equals(_CostCenter, value) Then
                OnPropertyChanging("CostCenter")
                _CostCenter = value
                OnPropertyChanged("CostCenter")
            End If
        End Set
    End Property

    Private _ExportCodePage As Integer
    Public Property ExportCodePage() As Integer
        Get
            Return _ExportCodePage
        End Get
        Set(ByVal value As Integer)
            ' The Integers are boxed for Object.Equals, which still compares them by value.
            If Not Object.Equals(_ExportCodePage, value) Then
                OnPropertyChanging("ExportCodePage")
                _ExportCodePage = value
                OnPropertyChanged("ExportCodePage")
            End If
        End Set
    End Property

    Private _CodePages As List(Of KeyValuePair(Of Integer, String))
    Public ReadOnly Property CodePages As List(Of KeyValuePair(Of Integer, String))
        Get
            ' Built on first access and cached, so later calls return the same list instance.
            If (_CodePages Is Nothing) Then
                ' Each entry pairs a code page number (key) with its encoding name (value), sorted
                ' by name so the list reads alphabetically.
                _CodePages = Text.Encoding.GetEncodings().Select(Function(itm) New KeyValuePair(Of Integer, String)(itm.CodePage, itm.Name)).OrderBy(Function(kvp) kvp.Value).ToList()
            End If

            Return _CodePages
        End Get
    End Property

    Protected Overrides Sub OnPropertyChanged(<System.Runtime.CompilerServices.CallerMemberName> Optional ByVal propertyName As String = Nothing)
        ' A null or blank name skips both persisting and the base notification.
        If Not String.IsNullOrWhiteSpace(propertyName) Then
            ' Names are matched as literal strings, so a renamed property would stop being saved
            ' without any error; unmatched names are only forwarded to the base.
            Select Case propertyName
                Case "DirPath"
                    My.Settings.LastSelectedDir = DirPath
                    My.Settings.Save()
                Case "DebtorAccount"
                    My.Settings.DebtorAccount = DebtorAccount
                    My.Settings.Save()
                Case "CostCenter"
                    My.Settings.CostCenter = CostCenter
                    My.Settings.Save()
                Case "ExportCodePage"
                    My.Settings.ExportCodePage = ExportCodePage
                    My.Settings.Save()
            End Select

            MyBase.OnPropertyChanged(propertyName)
        End If
    End Sub

    Private _SelectFolder As System.Windows.Input.ICommand
    Public ReadOnly Property SelectFolderCommand() As System.Windows.Input.ICommand
        Get
            If (_SelectFolder Is Nothing) Then
                ' The command can execute only when its parameter is a Window, which becomes the
                ' dialog's owner.
                _SelectFolder = New RelayCommand(Of Window)(Sub(win) SelectFolder(win), Function(win) win IsNot Nothing)
            End If
            Return _SelectFolder
        End Get
    End Property

    Private Sub SelectFolder(win As Window)
        Try
            Dim InitDir As String
            ' Falls back to My Documents when no folder was stored or the stored folder no longer
            ' exists.
            If (String.IsNullOrWhiteSpace(My.Settings.LastSelectedDir) OrElse (IO.Directory.Exists(My.Settings.LastSelectedDir) = False)) Then
                InitDir = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
            Else
                InitDir = My.Settings.LastSelectedDir
            End If

            Dim coFile As New Microsoft.WindowsAPICodePack.Dialogs.CommonOpenFileDialog() With {.Title = "Bitte wählen Sie einen Ordner aus", .EnsureFileExists = False, .EnsurePathExists = True, .IsFolderPicker = True, .InitialDirectory = InitDir}
            If (coFile.ShowDialog(win) = Microsoft.WindowsAPICodePack.Dialogs.CommonFileDialogResult.Ok) Then
                My.Settings.LastSelectedDir = coFile.FileName
                My.Settings.Save()
                ' If the path changed, this assignment persists it again through
                ' OnPropertyChanged.
                DirPath = coFile.FileName
            End If
        Catch ex As Exception
            ' Any failure is reported in a message box instead of propagating to the caller.
            MsgBox("Eine Exeption wurde ausgelöst:" & vbCrLf & ex.Message)
        End Try


    End Sub

End Class
