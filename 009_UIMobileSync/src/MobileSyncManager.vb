Imports System.IO
Imports System.Threading
Imports System.Windows.Forms
Imports Api.MobileSync
Imports Api.TechnicalData
Imports Ixtelix.Core
Imports Ixtelix.Tasks.Wpf
Imports Ixtelix.Windows.Tools
Imports UI.Common

Public NotInheritable Class MobileSyncManager
    Inherits ViewModelBaseWithProgress

#Region "Constants"
    Private Const msgTitle As String = "Mobile Datenübernahme"
#End Region

#Region "Fields"
    'we need our app instance for all sync tasks
    Private _app As Api.Application

    Private Shared _instance As MobileSyncManager
    Private Shared ReadOnly _lock As New Object
#End Region

#Region "Constructors and Destructors"

    'this is a singleton so private ctor
    Private Sub New()
    End Sub

#End Region

#Region "Properties"
    'synchronized singleton Instance property
    Public Shared ReadOnly Property Instance(ByVal app As Api.Application) As MobileSyncManager
        Get
            ' The lock makes the null check, creation and assignment of _app one step, so only one
            ' instance is ever built.
            SyncLock _lock
                ' The app argument is checked and stored only on first access. Later calls ignore
                ' it and return the instance bound to the first app.
                If _instance Is Nothing Then
                    'App inst has to be != Nothing
                    If app Is Nothing Then
                        Throw New ArgumentNullException(NameOf(app))
                    End If
                    _instance = New MobileSyncManager()
                    _instance._app = app
                End If
            End SyncLock

            Return _instance
        End Get
    End Property
#End Region

#Region "Public Methods"

    'getting mobile file path
    Public Async Function ImportMobileFile() As Task(Of Boolean)
        'close all open windows
        If Not WindowsManager.CloseAllWindows Then Return False

        'get filepath from file dialog
        Dim filePath As String = ""
        ' filePath stays empty unless the dialog returns OK, and the check below treats that as
        ' cancel.
        WpfRaiseEventHelper.SafeRaiseEventOnDispatcher(
            Sub()
                'set filedialog for mobil file
                Using dlg As OpenFileDialog = New OpenFileDialog
                    With dlg
                        .Title = "Importdatei wählen"
                        .Filter = "SQLite File (*.db3)|*.db3"

                        'set initial directory
                        If Not String.IsNullOrWhiteSpace(My.Settings.LastMobileImportPath) AndAlso Directory.Exists(My.Settings.LastMobileImportPath) Then
                            .InitialDirectory = My.Settings.LastMobileImportPath
                        Else
                            ' Falls back to Documents when the saved folder is blank or no longer
                            ' exists.
                            .InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
                        End If

                        'show dialog
                        If dlg.ShowDialog = DialogResult.OK Then

                            'save path
                            My.Settings.LastMobileImportPath = Path.GetDirectoryName(dlg.FileName)
                            ' Saving right away keeps the folder remembered even if the import
                            ' later fails.
                            My.Settings.Save()

                            'return file
                            filePath = dlg.FileName

                        End If
                    End With
                End Using
            End Sub)

        'return if no file was selected
        If String.IsNullOrWhiteSpace(filePath) Then Return False

        'proceed with file path
        Return Await StartImport(filePath)
    End Function
    ''' <summary>
    ''' Returns True only when ImportAsync reports 0. It returns False without importing when the
    ''' file names no known device.
    ''' </summary>
    Private Async Function StartImport(ByVal filePath As String) As Task(Of Boolean)

        ' Finally removes the wait cursor on the early return and on exceptions as well.
        Try
            'display wait cursor
            UIHelper.SetWaitCursor()
            Dim mobImp As New MobileDbImport(_app)
            mobImp.DbDir = Path.GetDirectoryName(filePath)
            mobImp.DbFileName = Path.GetFileName(filePath)
            ' GetDevice reads the file, so DbDir and DbFileName must be set before it.
            If mobImp.GetDevice() Is Nothing Then
                'fehler device nicht in db gefunden
                MessageBox.Show(Api.MobileSync.MobileSyncStrings.MsgNoDevNameInImportFile, msgTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End If

            'call import as
            Dim result As Integer = Await mobImp.ImportAsync(Progress)

            'return
            Return result = 0

        Finally
            'remove wait cursor
            UIHelper.RemoveWaitCursor()
        End Try
    End Function

    'create a mobile export file
    Public Async Function CreateMobileFile() As Task(Of Boolean)

        'close all open windows
        If Not WindowsManager.CloseAllWindows Then Return False

        'open target dir dlg and select device
        Dim selPath As String = ""
        ' Both values are set only after the folder and device dialogs are both confirmed.
        ' Otherwise the export is skipped.
        Dim selDevice As Device = Nothing
        WpfRaiseEventHelper.SafeRaiseEventOnDispatcher(
            Sub()
                'set folderbrowser for storage of mobil file
                Using dlg As FolderBrowserDialog = New FolderBrowserDialog

                    'set dialog parameters
                    dlg.Description = "Speicherort für das Datenbankfile auswählen."
                    If Not String.IsNullOrWhiteSpace(My.Settings.LastMobilePath) AndAlso Directory.Exists(My.Settings.LastMobilePath) Then
                        dlg.SelectedPath = My.Settings.LastMobilePath
                    Else
                        dlg.SelectedPath = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
                    End If
                    dlg.ShowNewFolderButton = True

                    'show dialog
                    If dlg.ShowDialog = DialogResult.OK Then

                        'set latest used path
                        My.Settings.LastMobilePath = dlg.SelectedPath
                        ' The folder is saved even if the device selection is then cancelled.
                        My.Settings.Save()

                        'open select device win
                        Dim selectObjWin As New SelectObjectWindow With {
                            .DataContext = _app.TechnicalDataManager,
                            .Title = "Gerät wählen",
                            .Description = "Wählen Sie aus, auf welches Mobilegerät Sie die Daten laden möchten.",
                            .ItemsSource = _app.TechnicalDataManager.Devices,
                            .SelectedValuePath = "Key"
                        }
                        If selectObjWin.ShowDialog.Value Then
                            ' Assigned only here, so cancelling the device window leaves selPath
                            ' empty and ends the export.
                            selPath = dlg.SelectedPath
                            selDevice = selectObjWin.SelectedItem
                        End If

                    End If
                End Using
            End Sub
        )

        'check if path and device was selected
        If String.IsNullOrWhiteSpace(selPath) Then Return False
        ' SelectedItem can be Nothing even after the window returns True.
        If selDevice Is Nothing Then Return False

        'selected a mobile device, proceed with export
        Return Await StartExport(selDevice, selPath)
    End Function
    ''' <summary>
    ''' Passes through ExportAsync's result; the wait cursor is removed in Finally on every exit.
    ''' </summary>
    Private Async Function StartExport(ByVal selDevice As Device, ByVal selPath As String) As Task(Of Boolean)

        Try
            'display wait cursor
            UIHelper.SetWaitCursor()

            'build the export db with the async task
            Dim mobExp As New MobileDbExport(_app, selDevice)
            ' DbDir must be set before ExportAsync runs.
            mobExp.DbDir = selPath

            'call export
            Dim result As Boolean = Await mobExp.ExportAsync(Progress)

            'return 
            Return result

        Finally
            'remove wait cursor
            UIHelper.RemoveWaitCursor()
        End Try
    End Function

#End Region

End Class
