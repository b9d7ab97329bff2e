' View model for a WPF import window that lets the user pick a file and run it through ImportData,
' either as a check only or as a full import. The full import asks for confirmation before storing
' the records in the database. ImportData works on a background task, and the results are copied
' into two lists that the preview window shows through Records. Each run rebuilds the log, the
' cancellation source and the result lists. Commands are disabled while IsInProgress is set, and
' most of them also need FullPath to point to an existing file.
Option Explicit On
Option Strict On
Imports System.ComponentModel
Imports System.IO
Imports System.Text
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Threading
Imports Api.AppSettings
Imports Api.Balance
Imports Api.Balance.Import
Imports Api.TechnicalData
Imports Ixtelix.Core
Imports Ixtelix.Core.Logging
Imports Ixtelix.Windows.Tools
Imports Ixtelix.Windows.Controls
Imports Ixtelix.Tasks
Imports Ixtelix.Tasks.Wpf
Imports Api.Parts
Imports Ixtelix.Core.Wpf
Imports Ixtelix.UserManagement.Api

Public Class ImportViewModel
	Inherits ViewModelBaseWithProgressAndLog(Of DBLogger)

#Region "Fields"

	''' <summary>
	''' Filled lazily by the AppSettingsManager property on first access.
	''' </summary>
	Private _AppSettingsManager As AppSettingsManager
	Private _PathToTargoFiles As String
	Private _TargoFileName As String
	Private _ShowAllRecords As Boolean
	''' <summary>
	''' Replaced at the start of every run by InitCancelationSource; CancelProcess signals it to
	''' stop the running ImportData.
	''' </summary>
	Private cts As System.Threading.CancellationTokenSource
	''' <summary>
	''' At most one preview window is held; OpenImportDataPreviewWindow closes the previous one
	''' before opening a new one.
	''' </summary>
	Private PreviewWindow As ImportDataPreviewWindow
	Private _BalanceManager As BalanceManager
	''' <summary>
	''' Replaced with a new list on every run rather than cleared, so the grid only picks up new
	''' data when Records change is raised.
	''' </summary>
	Private _ResultRecords As New List(Of ImpTempFileRecord)
	Private _ResultErrorRecors As New List(Of ImpTempFileRecord)
#End Region

#Region "Constructor(s)"

	''' <summary>
	''' BalanceManager must be assigned before CheckSysParams, because reading the default path goes
	''' through AppSettingsManager, which reads BalanceManager.Application.
	''' </summary>
	Public Sub New(ByVal balanceManager As BalanceManager)
		If balanceManager Is Nothing Then Throw New ArgumentNullException(NameOf(balanceManager))
		_BalanceManager = balanceManager
		CheckSysParams()
	End Sub

#End Region

#Region "Public Properties"

	Public ReadOnly Property BalanceManager As BalanceManager
		Get
			Return _BalanceManager
		End Get
	End Property

	Public Property PathToTargoFiles As String
		Get
			Return _PathToTargoFiles
		End Get
		Set(ByVal value As String)
			' Object.Equals treats two Nothing values as equal. FullPath is raised too because it
			' is derived from this value.
			If Not Object.Equals(_PathToTargoFiles, value) Then
				OnPropertyChanging(NameOf(PathToTargoFiles))
				_PathToTargoFiles = value
				OnPropertyChanged(NameOf(PathToTargoFiles))
				OnPropertyChanged(NameOf(FullPath))
			End If
		End Set
	End Property

	Public Property TargoFileName As String
		Get
			Return _TargoFileName
		End Get
		Set(ByVal value As String)
			If Not Object.Equals(_TargoFileName, value) Then
				OnPropertyChanging(NameOf(TargoFileName))
				_TargoFileName = value
				OnPropertyChanged(NameOf(TargoFileName))
				OnPropertyChanged(NameOf(FullPath))
			End If
		End Set
	End Property

	''' <summary>
	''' With folder "C:\imp" and no file name, it returns "C:\imp". With a file name but no folder,
	''' it returns "". With both, it returns "C:\imp\a.txt". Only the last case can pass the
	''' File.Exists checks that enable the commands.
	''' </summary>
	Public ReadOnly Property FullPath As String
		Get
			If String.IsNullOrWhiteSpace(TargoFileName) Then
				Return PathToTargoFiles
			ElseIf String.IsNullOrWhiteSpace(PathToTargoFiles) Then
				Return ""
			Else
				Return Path.Combine(PathToTargoFiles, TargoFileName)
			End If
		End Get
	End Property

	Public ReadOnly Property Records As List(Of ImpTempFileRecord)
		Get
			' ShowAllRecords starts as False, so by default only the error records are shown.
			If Not ShowAllRecords Then
				Return ResultErrorRecors
			End If
			Return ResultRecords
		End Get
	End Property

	Public Property ShowAllRecords As Boolean
		Get
			Return _ShowAllRecords
		End Get
		Set(ByVal value As Boolean)
			If _ShowAllRecords <> value Then
				_ShowAllRecords = value
				OnPropertyChanged(NameOf(ShowAllRecords))
				' Records is raised as well, so bound grids switch between the error list and the
				' full list.
				OnPropertyChanged(NameOf(Records))
			End If
		End Set
	End Property

#End Region

#Region "Private Properties"

	Private ReadOnly Property AppSettingsManager As AppSettingsManager
		Get
			' If the application's settings manager is not of this type, TryCast yields Nothing
			' and the lookup is repeated on the next access.
			If _AppSettingsManager Is Nothing Then _AppSettingsManager = TryCast(BalanceManager.Application.AppSettingsManager, AppSettingsManager)
			Return _AppSettingsManager
		End Get
	End Property

	Private ReadOnly Property ResultRecords As List(Of ImpTempFileRecord)
		Get
			Return _ResultRecords
		End Get
	End Property

	Private ReadOnly Property ResultErrorRecors As List(Of ImpTempFileRecord)
		Get
			Return _ResultErrorRecors
		End Get
	End Property

#End Region

#Region "Private Methods"

	''' <summary>
	''' The log is cleared and cached entries are kept for the summary, so CreateSummary in
	''' StartProcess reports only the current run.
	''' </summary>
	Private Sub InitLog()
		MyBase.InitLog(DBLogger.Log)
		Log.WriteLogLevel = Api.Common.CurrentLogLevel
		Log.CachingLogEntriesForSummary = True
		Log.DeleteLog()
	End Sub

	Private Sub InitCancelationSource()
		' The previous source is disposed before a new one is created, so a cancelled token never
		' leaks into the next run.
		If cts IsNot Nothing Then
			cts.Dispose()
			cts = Nothing
		End If
		cts = New System.Threading.CancellationTokenSource
	End Sub

	Private Sub OpenImportDataPreviewWindow()
		WpfRaiseEventHelper.SafeRaiseEventOnDispatcher(
			Sub()
				' The old window's DataContext is cleared before closing so its bindings let go of
				' this view model. The new window binds to Records and ShowAllRecords through
				' DataContext = Me.
				If PreviewWindow IsNot Nothing Then
					PreviewWindow.DataContext = Nothing
					PreviewWindow.Close()
					PreviewWindow = Nothing
				End If
				PreviewWindow = New ImportDataPreviewWindow
				PreviewWindow.DataContext = Me
				PreviewWindow.Show()
			End Sub)
	End Sub

	Private Function DisplayMessage(ByVal text As String,
									ByVal button As MessageBoxButton,
									ByVal icon As MessageBoxImage,
									ByVal defaultResult As MessageBoxResult) As MessageBoxResult
		Dim disp As Dispatcher = Windows.Application.Current.Dispatcher
		' On the UI thread the message box is shown directly. Otherwise Invoke blocks the worker
		' until the user answers and then returns that answer.
		If disp.CheckAccess Then
			Return MessageBox.Show(text, BalanceStrings.ImportWindowTitle, button, icon, defaultResult)
		Else
			Return disp.Invoke(Function() MessageBox.Show(text, BalanceStrings.ImportWindowTitle, button, icon, defaultResult))
		End If
	End Function

	Private Sub DisplayError(ByVal ex As Exception)
		If ex IsNot Nothing Then
			Dim disp As Dispatcher = Windows.Application.Current.Dispatcher
			If disp.CheckAccess Then
				DisplayErrorInternal(ex)
			Else
				disp.Invoke(Sub() DisplayErrorInternal(ex))
			End If
		End If
	End Sub

	Private Sub DisplayErrorInternal(ByVal ex As Exception)
		If ex IsNot Nothing Then
			MessageBox.Show(ex.CreateLogString(0),
							BalanceStrings.ImportWindowTitle,
							MessageBoxButton.OK,
							MessageBoxImage.Error)
		End If
	End Sub

	Private Sub CheckSysParams()
		PathToTargoFiles = AppSettingsHelper.GetPathToTargoFiles(AppSettingsManager)
	End Sub

#End Region

#Region "Public Methods"

	''' <summary>
	''' Runs one import or check, shows the outcome and writes the protocol. It returns the load
	''' result or, after a confirmed save, the save result. It returns False before any protocol is
	''' written if ImportData's CheckSysParams fails.
	''' </summary>
	Public Async Function StartProcess(checkOnly As Boolean) As Task(Of Boolean)
		InitLog()
		InitCancelationSource()
		' Both lists are emptied before loading, so a failed run never shows records from the
		' previous one.
		_ResultRecords = New List(Of ImpTempFileRecord)
		_ResultErrorRecors = New List(Of ImpTempFileRecord)
		OnPropertyChanged(NameOf(Records))
		Dim exRes As InvalidOperationException = Nothing
		Dim result As Boolean
		Using importData As New ImportData(BalanceManager, Progress, Log, cts.Token)
			If Not importData.CheckSysParams Then
				Return False
			End If
			Try
				' The import runs on the thread pool to keep the UI responsive, and the
				' continuation resumes on the captured context.
				result = Await Task.Run(Async Function() Await importData.StartImportAsync(FullPath, checkOnly))
				If result Then
					_ResultRecords = New List(Of ImpTempFileRecord)(importData.TempFile.Records)
					_ResultErrorRecors = New List(Of ImpTempFileRecord)(importData.TempFile.ErrorRecors)
					OnPropertyChanged(NameOf(Records))
					Dim saveAdded As Boolean
					If Not checkOnly Then
						' With 0 insertable records the user is only told, and nothing is saved.
						' With 3 errors and 40 insertable records, both counts are shown in a
						' Yes/No prompt. With 0 errors and 40 insertable records, only the count
						' is shown.
						If importData.TempFile.GetRecCountOfCanInsert = 0 Then
							DisplayMessage(BalanceStrings.MsgCanNotStoreToDB, MessageBoxButton.OK, MessageBoxImage.Exclamation, MessageBoxResult.OK)
						ElseIf importData.TempFile.GetRecCountOfErrors > 0 Then
							Dim msgResult As MessageBoxResult = DisplayMessage(
								String.Format(BalanceStrings.MsgCanStoreToDBWithErrors, importData.TempFile.GetRecCountOfErrors, importData.TempFile.GetRecCountOfCanInsert),
								MessageBoxButton.YesNo,
								MessageBoxImage.Question,
								MessageBoxResult.Yes)
							If msgResult = MessageBoxResult.Yes Then
								saveAdded = True
							End If
						Else
							Dim msgResult As MessageBoxResult = DisplayMessage(
								String.Format(BalanceStrings.MsgCanStoreToDBNoErrors, importData.TempFile.GetRecCountOfCanInsert),
								MessageBoxButton.YesNo,
								MessageBoxImage.Question,
								MessageBoxResult.Yes)
							If msgResult = MessageBoxResult.Yes Then
								saveAdded = True
							End If
						End If
						' Saving is a second phase, so the progress display and state flags are
						' reset as for a new run.
						If saveAdded Then
							ResetProgressInfo()
							IsFinished = False
							IsCanceling = False
							IsInProgress = True
							' The load result is overwritten here, so the caller sees whether the
							' save succeeded.
							result = Await Task.Run(Async Function() Await importData.StartSaveTempDataInDB)
							If result Then
								DisplayMessage(BalanceStrings.MsgStoreToDBSuccess, MessageBoxButton.OK, MessageBoxImage.Information, MessageBoxResult.OK)
							Else
								DisplayMessage(BalanceStrings.MsgStoreToDBFailed & vbCrLf & vbCrLf & BalanceStrings.MsgLogInfo,
											   MessageBoxButton.OK, MessageBoxImage.Exclamation, MessageBoxResult.OK)
							End If
						Else
							' When nothing is saved, the log records whether that was for lack of
							' valid data or because the user declined.
							If importData.TempFile.GetRecCountOfCanInsert = 0 Then
								Log.Info(BalanceStrings.LogNoValidDataFound)
							Else
								Log.Info(BalanceStrings.LogImportCanceledByUser)
							End If
						End If
					End If
				Else
					' FullPath fills the placeholder in the combined message text.
					DisplayMessage(String.Format(BalanceStrings.MsgCanNotLoadImportFile & vbCrLf & vbCrLf & BalanceStrings.MsgLogInfo, FullPath),
						  MessageBoxButton.OK, MessageBoxImage.Exclamation, MessageBoxResult.OK)
				End If
			Catch ex As Exception
				' The exception is held back instead of thrown, so the protocol is still saved and
				' displayed before the error reaches the caller.
				result = False
				exRes = New InvalidOperationException(BalanceStrings.ExErrorBalanceImport, ex)
				Log.Fatal(exRes)
			End Try
			' The protocol and summary are produced on every path that gets past CheckSysParams,
			' including failures.
			Await importData.SaveProtocol
			Log.CreateSummary(Log.WriteLogLevel)
			DisplayProtocol(importData.LogDescription.ToString, Nothing, False)
		End Using
		' Rethrown only after the Using block has disposed importData. StartImport and CheckImport
		' catch it and show it with DisplayError.
		If exRes IsNot Nothing Then
			Throw exRes
		End If
		' The preview opens only after a successful check-only run. A full import reports through
		' message boxes instead.
		If result AndAlso checkOnly Then
			OpenImportDataPreviewWindow()
		End If
		Return result
	End Function

#End Region

#Region "Commands"

#Region "StartImportCommand"

	Private _StartImport As ICommand

	Public ReadOnly Property StartImportCommand As ICommand
		Get
			If _StartImport Is Nothing Then
				' Disabled while a run is active or when FullPath does not name an existing file.
				_StartImport = New UMRelayCommand(Me.GetType.Name, AddressOf StartImport, Function() If(IsInProgress, False, IO.File.Exists(FullPath)), NameOf(StartImportCommand))
			End If
			Return _StartImport
		End Get
	End Property

	''' <summary>
	''' As an Async Sub, it cannot pass exceptions to the command, so it catches them itself. The
	''' Finally block restores the idle state whatever the outcome.
	''' </summary>
	Private Async Sub StartImport()
		Try
			UIHelper.SetWaitCursor()
			IsFinished = False
			IsCanceling = False
			IsInProgress = True
			Await StartProcess(False)
		Catch ex As Exception
			DisplayError(ex)
		Finally
			ResetProgressInfo()
			IsFinished = True
			IsInProgress = False
			UIHelper.RemoveWaitCursor()
		End Try
	End Sub

#End Region

#Region "CheckImportCommand"

	Private _CheckImport As ICommand

	Public ReadOnly Property CheckImportCommand As ICommand
		Get
			If _CheckImport Is Nothing Then
				_CheckImport = New UMRelayCommand(Me.GetType.Name, AddressOf CheckImport, Function() If(IsInProgress, False, IO.File.Exists(FullPath)), NameOf(CheckImportCommand))
			End If
			Return _CheckImport
		End Get
	End Property

	''' <summary>
	''' Same flow as StartImport, but with checkOnly True, so nothing is written to the database and
	''' the preview window opens on success.
	''' </summary>
	Private Async Sub CheckImport()
		Try
			UIHelper.SetWaitCursor()
			IsFinished = False
			IsCanceling = False
			IsInProgress = True
			Await StartProcess(True)
		Catch ex As Exception
			DisplayError(ex)
		Finally
			ResetProgressInfo()
			IsFinished = True
			IsInProgress = False
			UIHelper.RemoveWaitCursor()
		End Try
	End Sub

#End Region

#Region "Close"

#Region "CancelProcessCommand"

	Private _CancelProcess As ICommand

	Public ReadOnly Property CancelProcessCommand As ICommand
		Get
			If _CancelProcess Is Nothing Then
				' Enabled only while a run is in progress and a cancellation source exists.
				_CancelProcess = New UMRelayCommand(Me.GetType.Name, AddressOf CancelProcess, Function() If(cts Is Nothing, False, If(IsInProgress, True, False)), NameOf(CancelProcessCommand))
			End If
			Return _CancelProcess
		End Get
	End Property

	Private Sub CancelProcess()
		' The guard stops a second prompt once cancelling has begun or the run has finished. No is
		' the default button, and both the question and the answer are logged.
		If IsInProgress AndAlso Not IsCanceling AndAlso Not IsFinished AndAlso cts IsNot Nothing Then
			Dim result As MessageBoxResult = MessageBox.Show(BalanceStrings.MsgQstnTextCancelInvRunProcess,
							BalanceStrings.ImportWindowTitle,
							MessageBoxButton.YesNo,
							MessageBoxImage.Question,
							MessageBoxResult.No)
			Log.Info(BalanceStrings.MsgQstnTextCancelInvRunProcess)
			Log.Info(String.Format(BalanceStrings.MsgResultLogText, result.ToString))
			If result = MessageBoxResult.Yes Then
				IsCanceling = True
				Log.Warning(BalanceImpStrings.LogCancelInvRun)
				Progress.Report(New ProgressInfo(Nothing, -1, BalanceImpStrings.LogCancelInvRun, -1, -1, True, False))
				' Signals the token that was passed to ImportData when the run started.
				cts.Cancel()
			End If
		End If
	End Sub

#End Region

#End Region

#Region "ReadInfoCommand"

	Private _ReadInfo As ICommand

	Public ReadOnly Property ReadInfoCommand As ICommand
		Get
			If _ReadInfo Is Nothing Then
				_ReadInfo = New UMRelayCommand(Me.GetType.Name, AddressOf ReadInfo, Function() If(IsInProgress, False, IO.File.Exists(FullPath)), NameOf(ReadInfoCommand))
			End If
			Return _ReadInfo
		End Get
	End Property

	Private Sub ReadInfo()
		If Not String.IsNullOrWhiteSpace(FullPath) AndAlso File.Exists(FullPath) Then
			' Reads the file with code page 1252 unless a byte order mark says otherwise, and
			' gathers every line that starts with ";" as remarks.
			Using rdr As New StreamReader(FullPath, Encoding.GetEncoding(1252), True)
				Dim sb As New StringBuilder
				' The EndOfStream check before each ReadLine keeps str from being Nothing inside
				' the loop.
				Do Until rdr.EndOfStream
					Dim str As String = rdr.ReadLine
					If str.StartsWith(";") Then
						sb.AppendLine(str)
					End If
				Loop
				' With no ";" lines, the user gets a notice instead of an empty remarks window.
				If sb.Length = 0 Then
					MessageBox.Show(BalanceStrings.MsgTextNoRemarks, BalanceStrings.MsgTitleRemarks, MessageBoxButton.OK, MessageBoxImage.Exclamation)
				Else
					Dim wnd As New RemarksWindow(sb.ToString)
					wnd.Show()
				End If
			End Using
		End If
	End Sub

#End Region

#Region "SelectFileCommand"

	Private _SelectFile As ICommand

	Public ReadOnly Property SelectFileCommand As ICommand
		Get
			If _SelectFile Is Nothing Then
				' Always enabled except while a run is in progress.
				_SelectFile = New UMRelayCommand(Me.GetType.Name, AddressOf SelectFile, Function() If(IsInProgress, False, True), NameOf(SelectFileCommand))
			End If
			Return _SelectFile
		End Get
	End Property

	Private Sub SelectFile()
		' The "*.D*" pattern admits any extension that begins with D, alongside .txt and .csv.
		Dim dlg As New Microsoft.Win32.OpenFileDialog With {
			.Title = BalanceStrings.DlgSelectImpFile,
			.Filter = "Text Dateien (*.txt;*.csv;*.D*)|*.txt;*.csv;*.D*|Alle Dateien (*.*)|*.*",
			.InitialDirectory = PathToTargoFiles
		}
		' Falls back to the user's documents folder when the stored folder no longer exists.
		If Not IO.Directory.Exists(dlg.InitialDirectory) Then dlg.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
		If dlg.ShowDialog Then
			' Each setter raises FullPath, so the command states are re-evaluated for the new
			' file.
			TargoFileName = Path.GetFileName(dlg.FileName)
			PathToTargoFiles = Path.GetDirectoryName(dlg.FileName)
		End If
	End Sub

#End Region

#Region "SetPathDefaultCommand"

	Private _SetPathDefault As ICommand

	Public ReadOnly Property SetPathDefaultCommand As ICommand
		Get
			If _SetPathDefault Is Nothing Then
				_SetPathDefault = New UMRelayCommand(Me.GetType.Name, AddressOf SetPathDefault, Function() If(IsInProgress, False, True), NameOf(SetPathDefaultCommand))
			End If
			Return _SetPathDefault
		End Get
	End Property

	Private Sub SetPathDefault()
		' Persists the current folder, which the constructor reads back through CheckSysParams the
		' next time the view model is created.
		AppSettingsHelper.SetPathToTargoFiles(AppSettingsManager, PathToTargoFiles)
		MessageBox.Show(BalanceStrings.MsgTextPathSavedAsDefault,
						BalanceStrings.MsgTitleFileInfo,
						MessageBoxButton.OK,
						MessageBoxImage.Information)
	End Sub

#End Region

#Region "ExcelExportCommand"

	Private _ExcelExport As ICommand

	Public ReadOnly Property ExcelExportCommand As ICommand
		Get
			' Always enabled; the DataGrid to export arrives as the command parameter.
			If _ExcelExport Is Nothing Then _ExcelExport = New UMRelayCommand(Of DataGrid)(Me.GetType.Name, AddressOf ExcelExport, Function() True, NameOf(ExcelExportCommand))
			Return _ExcelExport
		End Get
	End Property

	Private Sub ExcelExport(ByVal dg As DataGrid)
		If dg IsNot Nothing Then
			DataGridExcelExport.ExportToExcel(dg, Nothing)
		End If
	End Sub

#End Region

#Region "CloseCommand"

	Private _Close As ICommand

	Public ReadOnly Property CloseCommand As ICommand
		Get
			' Enabled only when a window is passed as the parameter and no run is active.
			If _Close Is Nothing Then _Close = New UMRelayCommand(Of Object)(Me.GetType.Name, Sub(win) Close(TryCast(win, Window)), Function(win) If(win Is Nothing, False, If(IsInProgress, False, True)), NameOf(CloseCommand))
			Return _Close
		End Get
	End Property

	Private Sub Close(ByVal win As Window)
		If win IsNot Nothing Then win.Close()
		' The view model is disposed after its window closes, so it must not be reused afterwards.
		Dispose()
	End Sub

#End Region

#End Region

End Class
