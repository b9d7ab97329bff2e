' Backs the import/export window. It holds a Dataflow that records the file, the direction and the
' target company. It lets the user pick a dump file and reads the file's header to decide whether
' an import covers the full database or one company. It then runs the export or import through
' ExportImportManager. For imports, StartProcessCommand stays disabled until BrowseImpExpFile has
' found an existing file and read a known header. Property setters raise PropertyChanged only when
' the value actually changes.
Imports Gallanix.Dal
Imports Api.Common
Imports Api.Base
Imports Microsoft.Win32
Imports System.IO
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Input
Imports Ixtelix.Data
Imports Ixtelix.UserManagement
Imports Ixtelix.UserManagement.Api

Public Class ImportExportViewModel
	Implements INotifyPropertyChanged

	''' <summary>
	''' These are the option codes read from a dump header: 1 marks a full-database dump and 2 a
	''' single-company dump; BrowseImpExpFile treats any other value as unsupported.
	''' </summary>
	Private Const GallanixFullDatabaseOptionCode As Integer = 1
	Private Const GallanixCompanyOptionCode As Integer = 2

	Private _app As Api.Application
	Private _dataflow As Api.ExportImport.Dataflow
	Private _currentDumpHeader As Ixtelix.DBExpImp.Api.DumpHeader
	Private _isFullDbImport As Boolean
	Private _isImportSettingsEnabled As Boolean


	''' <summary>
	''' Preselects the first company, if one exists, and defaults to importing as a new client; the
	''' Dataflow getter creates the instance on first use.
	''' </summary>
	Public Sub New(app As Api.Application)

		If app Is Nothing Then
			Throw New ArgumentNullException(NameOf(app))
		End If

		Me._app = app

		' This reads through the Application property, so _app must be assigned before this line.
		If Application.BaseDataManager.Companies.Count <> 0 Then
			Me.Dataflow.Company = Application.BaseDataManager.Companies(0)
		End If
		Me.Dataflow.IsNewClient = True
	End Sub

	Public Property IsImportSettingsEnabled As Boolean
		Get
			Return _isImportSettingsEnabled
		End Get
		Set
			If Equals(Value, _isImportSettingsEnabled) Then
				Return
			End If
			_isImportSettingsEnabled = Value
			OnPropertyChanged("IsImportSettingsEnabled")
		End Set
	End Property

	Public Property IsFullDbImport As Boolean
		Get
			Return _isFullDbImport
		End Get
		Set
			If Equals(Value, _isFullDbImport) Then
				Return
			End If
			_isFullDbImport = Value
			OnPropertyChanged("IsFullDbImport")
		End Set
	End Property

	Public ReadOnly Property Application As Api.Application
		Get
			Return Me._app
		End Get
	End Property


	Public Property CurrentDumpHeader As Ixtelix.DBExpImp.Api.DumpHeader
		Get
			Return _currentDumpHeader
		End Get
		Set
			If Equals(Value, _currentDumpHeader) Then
				Return
			End If
			_currentDumpHeader = Value
			OnPropertyChanged("CurrentDumpHeader")
		End Set
	End Property

	''' <summary>
	''' The Dataflow is created lazily, so reads never return Nothing; setting it to Nothing gives a
	''' fresh instance on the next read.
	''' </summary>
	Public Property Dataflow As Api.ExportImport.Dataflow
		Get
			If Me._dataflow Is Nothing Then
				Me._dataflow = New Api.ExportImport.Dataflow()
			End If
			Return Me._dataflow
		End Get
		Set
			If Equals(Me._dataflow, Value) Then
				Return
			End If
			Me._dataflow = Value
			OnPropertyChanged("Dataflow")
		End Set
	End Property

#Region "Select File"


	''' <summary>
	''' Returns the chosen path, or an empty string when the dialog is cancelled; with
	''' checkFileExists set, only an existing file can be picked.
	''' </summary>
	Private Function SelectFile(win As Window, title As String, strPath As String, checkFileExists As Boolean) As String

		Dim result = ""

		Dim dlg As New OpenFileDialog()
		dlg.Multiselect = False
		dlg.Title = title
		dlg.InitialDirectory = strPath
		dlg.Filter = $"DBExpImp dumps (*.dbdmp;*.zip)|*.dbdmp;*.zip|Zip files (*.zip)|*.zip|All files (*.*)|*.*"
		dlg.FileName = GetDefaultFileName()
		dlg.CheckFileExists = checkFileExists

		Dim dlgResult = dlg.ShowDialog(win)

		If dlgResult = True Then
			result = dlg.FileName
		End If

		Return result
	End Function

	''' <summary>
	''' Builds a suggested file name from a prefix, the database name and today's date as ddMMyyyy.
	''' For example, company text X and database Main give "X_Main_" followed by the date. With
	''' neither a full-database export nor a company, the name starts with the underscore.
	''' </summary>
	Private Function GetDefaultFileName() As String
		Dim result = ""
		If Dataflow.IsFullDatabase Then
			result += "Full Database"
		Else
			If Dataflow.Company IsNot Nothing Then
				result += Me.Dataflow.Company.ToString()
			End If
		End If

		' The database name is parsed from the shared data set's connection string, using that
		' data set's provider.
		Dim dbHlpr = New Ixtelix.Data.Core.DbConnectionStringHelper(GallanixDataSet.GetInstance.ProviderName)
		dbHlpr.ConnectionString = GallanixDataSet.GetInstance.ConnectionString

		result += $"_{dbHlpr.Database}_{Date.Now.ToString("ddMMyyyy")}"

		Return result
	End Function

	''' <summary>
	''' Stops at the first missing input, shows a message and returns False. The file path is
	''' checked first, then the company. An import needs a company only for a per-company dump going
	''' into an existing client; an export needs one unless the whole database is exported.
	''' </summary>
	Private Function Validating() As Boolean


		If String.IsNullOrWhiteSpace(Dataflow.FilePath) Then
			ShowErrorMessage(ExportImportStrings.TitleFilepathMissing, ExportImportStrings.MsgPleaseCompleteFilepathField)
			Return False
		End If

		If Dataflow.IsImport Then
			If Not IsFullDbImport AndAlso Not Dataflow.IsNewClient AndAlso Dataflow.Company Is Nothing Then
				ShowErrorMessage(ExportImportStrings.TitleClientMissing, ExportImportStrings.MsgPleaseSelectAClient)
				Return False
			End If
		Else
			If Not Dataflow.IsFullDatabase AndAlso Dataflow.Company Is Nothing Then
				ShowErrorMessage(ExportImportStrings.TitleClientMissing, ExportImportStrings.MsgPleaseSelectAClient)
				Return False
			End If
		End If

		Return True

	End Function

	Private Sub ShowErrorMessage(title As String, caption As String)
		MessageBox.Show(caption, title, MessageBoxButton.OK, MessageBoxImage.Error)
	End Sub

#End Region

#Region "Commands"
	''' <summary>
	''' Each command is created on first access and then cached; its CanExecute requires a window as
	''' the command parameter.
	''' </summary>
	Private _CloseWin As ICommand
	Public ReadOnly Property CloseWinCommand As ICommand
		Get
			If _CloseWin Is Nothing Then
				_CloseWin = New UMRelayCommand(Of Window)(
							Me.GetType().Name,
							Sub(win)
								CloseWin(win)
							End Sub,
							Function(win) win IsNot Nothing,
							"CloseWinCommand")
			End If
			Return _CloseWin
		End Get
	End Property

	Private Sub CloseWin(win As Window)
		If win Is Nothing Then Exit Sub

		win.Close()
	End Sub

	Private _BrowseImpExpFile As ICommand
	Public ReadOnly Property BrowseImpExpFileCommand As ICommand
		Get
			If _BrowseImpExpFile Is Nothing Then
				_BrowseImpExpFile = New UMRelayCommand(Of Window)(
							Me.GetType().Name,
							Sub(win)
								BrowseImpExpFile(win)
							End Sub,
							Function(win) win IsNot Nothing,
							"BrowseImpExpFileCommand")
			End If
			Return _BrowseImpExpFile
		End Get
	End Property


	''' <summary>
	''' The starting folder is the folder of the current path, else the last folder saved in
	''' settings, else My Documents.
	''' </summary>
	Private Sub BrowseImpExpFile(win As Window)

		Dim initialPath = ""
		If Not String.IsNullOrWhiteSpace(Path.GetDirectoryName(Dataflow.FilePath)) AndAlso Directory.Exists(Path.GetDirectoryName(Dataflow.FilePath)) Then
			initialPath = Path.GetDirectoryName(Dataflow.FilePath)
		ElseIf Not String.IsNullOrWhiteSpace(My.Settings.LastSelectedFilePath) AndAlso Directory.Exists(My.Settings.LastSelectedFilePath) Then
			initialPath = My.Settings.LastSelectedFilePath
		Else
			initialPath = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
		End If

		' Passing IsImport as checkFileExists means imports must pick an existing file, while
		' exports may name a new one.
		Dim filepath = Me.SelectFile(win, ExportImportStrings.TitleSelectFile, initialPath, Dataflow.IsImport)
		If Not String.IsNullOrWhiteSpace(filepath) Then

			' Check export options
			If IO.File.Exists(filepath) Then
				Try
					' Waits for the async header read to finish; any exception goes to the Catch,
					' which clears the state the same way as an unknown option code.
					CurrentDumpHeader = New Ixtelix.DBExpImp.Api.DumpInspectionService().ReadHeaderAsync(filepath, Nothing, System.Threading.CancellationToken.None).GetAwaiter().GetResult()
					If CurrentDumpHeader.OptionCode = ImportExportViewModel.GallanixFullDatabaseOptionCode Then
						' FullDatabase
						IsFullDbImport = True
						IsImportSettingsEnabled = False
					ElseIf CurrentDumpHeader.OptionCode = ImportExportViewModel.GallanixCompanyOptionCode Then
						' Company
						IsFullDbImport = False
						IsImportSettingsEnabled = True
					Else
						' Clearing the header for an unknown option code keeps StartProcessCommand
						' disabled for imports.
						CurrentDumpHeader = Nothing
						IsFullDbImport = False
						IsImportSettingsEnabled = False
					End If
				Catch ex As Exception
					CurrentDumpHeader = Nothing
					IsFullDbImport = False
					IsImportSettingsEnabled = False
				End Try
			Else
				' No file exists at the path yet, as when an export names a new target, so there
				' is no header to read.
				CurrentDumpHeader = Nothing
				IsFullDbImport = False
				IsImportSettingsEnabled = False
			End If


			' Every new selection resets to importing as a new client, which undoes any earlier
			' choice of an existing client.
			Me.Dataflow.IsNewClient = True

			Me.Dataflow.FilePath = filepath
			' Saves the folder so a later browse can start there when the current path's folder is
			' unavailable.
			My.Settings.LastSelectedFilePath = Path.GetDirectoryName(Me.Dataflow.FilePath)
			My.Settings.Save()
		End If
	End Sub


	Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
	Private Sub OnPropertyChanged(propertyName As String)
		RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
	End Sub

	''' <summary>
	''' Runs only after Validating passes; the window closes only when the manager returns True. An
	''' exception is shown as a message and leaves the window open.
	''' </summary>
	Private Async Function StartProcessAsync(win As Window) As Task
		If Not Validating() Then Exit Function

		Try

			If Me.Dataflow.IsImport Then
				Dim result = Await Api.ExportImport.ExportImportManager.ExecuteImportAsync(Me.Dataflow, Me.Application, win, True, 3)
				If result = True Then

					' zurücksetzen
					GallanixDataSet.GetInstance.ResetDS()
					Me._app.ResetCollections(True)
					Me._app.ResetManagers(True)

					If win IsNot Nothing Then
						win.Close()
					End If

				End If


			Else
				Dim result = Await Api.ExportImport.ExportImportManager.ExecuteExportAsync(Me.Dataflow, Me._app, win)
				If result = True Then

					If win IsNot Nothing Then
						win.Close()
					End If

				End If

			End If
		Catch ex As Exception
			ShowErrorMessage("Export/Import fehlgeschlagen", ex.Message)
		End Try
	End Function

	Private _StartProcess As ICommand
	Public ReadOnly Property StartProcessCommand As ICommand
		Get
			If _StartProcess Is Nothing Then
				' The Async Sub does not wait for completion; StartProcessAsync catches its own
				' exceptions.
				_StartProcess = New UMRelayCommand(Of Window)(
							Me.GetType().Name,
							Async Sub(win) Await StartProcessAsync(win),
							Function(win)
								' The command is disabled without a window or a path. For imports
								' it also stays disabled until the file exists and a header with a
								' known option code has been read.
								If win Is Nothing Then
									Return False
								ElseIf String.IsNullOrWhiteSpace(Dataflow.FilePath) Then
									Return False
								ElseIf Dataflow.IsImport AndAlso Not IO.File.Exists(Dataflow.FilePath) Then
									' Import-File sicherstellen
									Return False
								ElseIf Dataflow.IsImport AndAlso CurrentDumpHeader Is Nothing Then
									Return False
								Else
									Return True
								End If
							End Function,
							"StartProcessCommand")
			End If
			Return _StartProcess
		End Get
	End Property

#End Region

End Class
