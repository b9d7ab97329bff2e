Option Strict Off
Option Explicit On

Imports Api.Common
Imports Ixtelix.Data
Imports Ixtelix.Data.Info
Imports System.ComponentModel
Imports System.IO

'''<summary>
''' Lädt die Daten aus der Danbank und ermöglicht den Zugriff auf die Entitätsklassen.
'''</summary>
<DisplayName("AppSettingsManager"), Description("Lädt die Daten aus der Danbank und ermöglicht den Zugriff auf die Entitätsklassen.")>
Public Class AppSettingsManager
	Inherits BaseManager(Of Gallanix.Dal.GallanixDataSet)
	Implements IAppSettingsManager

#Region " DomainServiceBase "

#Region " RootSystemModules "

	Public ReadOnly Property RootSystemModules() As SystemModules
		Get
			If MyBase.GetCollection("RootSystemModules") Is Nothing Then
				' Built on first access and cached under "RootSystemModules". A ParentModuleNbr of
				' 0 and a NULL ParentModuleNbr both count as a root, and rows are sorted by
				' ModuleNbr. ResetRootModules drops the cache, so the next access rebuilds it.
				MyBase.SetCollection("RootSystemModules", New SystemModules(Me, "(ParentModuleNbr = 0 OR ParentModuleNbr IS NULL)", "ModuleNbr"))
			End If
			Return DirectCast(MyBase.GetCollection("RootSystemModules"), SystemModules)
		End Get
	End Property

	Dim _adminMode As Boolean
	Public Property AdminMode As Boolean
		Get
			Return _adminMode
		End Get
		Set(value As Boolean)
			' PropertyChanged is raised only on a real change, so setting the same value fires no
			' event.
			If Not _adminMode = value Then
				_adminMode = value
				OnPropertyChanged("AdminMode")
			End If
		End Set
	End Property

	Private ReadOnly _DefaultSysParamsZipFileId As String = "DefaultSysParamsZipFile"
	''' <summary>
	''' Resolved once per instance from the host executable's folder, one level up, then
	''' Tools\AS\StdSysParam.dbdmp. A different host process gives a different path.
	''' </summary>
	Private ReadOnly _DefaultSysParamsZipFilePath As String = Path.GetFullPath(Path.Combine(Path.GetDirectoryName(Process.GetCurrentProcess.MainModule.FileName), "..\Tools\AS\StdSysParam.dbdmp"))

	Public ReadOnly Property DefaultSysParamsZipFileId As String
		Get
			Return _DefaultSysParamsZipFileId
		End Get
	End Property

	Public ReadOnly Property DefaultSysParamsZipFilePath As String
		Get
			Return _DefaultSysParamsZipFilePath
		End Get
	End Property

#End Region

	''' <summary>
	''' Ruft den Systemwert zur angegebenen Konstante ab bzw. legt den System-Parameterwert auf entsprechende Konstante fest.
	''' </summary>
	''' <param name="internalCode">Der Wert der Konstante.</param>
	''' <value>Der Parameterwert.</value>
	''' <returns>Der Systemwert.</returns>
	Friend Function GetSysParam(ByVal internalCode As Integer) As SystemParameter
		' The first parameter with this InternalCode wins when there are duplicates. Returns
		' Nothing when none exists. Accessing SystemParameters loads that collection if it is not
		' cached yet.
		Return (From itm In SystemParameters
						Where itm.InternalCode = internalCode).FirstOrDefault()
	End Function

	Friend Function GetSysParamValue(ByVal internalCode As Integer) As Object
		Dim param As SystemParameter = GetSysParam(internalCode)
		If param Is Nothing Then
			' Unknown codes give Nothing, not an exception.
			Return Nothing
		Else
			' Parameters edited through a path or file dialog keep their value in Path rather than
			' Value.
			If param.PathDialog OrElse param.FileDialog Then
				Return param.Path
			Else
				Return param.Value
			End If
		End If
	End Function

	Friend Sub SetSysParamValue(ByVal internalCode As Integer, ByVal value As Object)
		Dim sp As SystemParameter = GetSysParam(internalCode)
		' An unknown code is silently ignored and nothing is saved.
		If sp Is Nothing Then Return
		sp.Value = value
		sp.Save(False)
	End Sub

	Public Function GetSysParamName(ByVal internalCode As Integer) As String

		Dim sp As SystemParameter = GetSysParam(internalCode)
		' An unknown code yields an empty string.
		If sp Is Nothing Then Return ""

		Return sp.DisplayText
	End Function


	Public Sub ResetRootModules()
		' Removes only the cached root collection; the next RootSystemModules access queries
		' again.
		MyBase.RemoveCollection("RootSystemModules", True)
	End Sub

	Public Property AutoImportEnabled As Boolean = True

	Public Function StartAutoImport(ByVal searchDirectory As String, ByVal impFileNameStartsWith As String, Optional ByVal dontDeleteFile As Boolean = False) As Boolean
		' When disabled, this returns False before any argument checks, so invalid arguments only
		' throw while auto import is enabled.
		If Not AutoImportEnabled Then Return False

		If String.IsNullOrWhiteSpace(impFileNameStartsWith) Then Throw New ArgumentException(AppSettingsStrings.ErrFileNameStartsWithNotSet, "impFileNameStartsWith")
		If String.IsNullOrWhiteSpace(searchDirectory) Then Throw New ArgumentException(AppSettingsStrings.ErrSearchDirectoryNotSet, "searchDirectory")
		If Not IO.Directory.Exists(searchDirectory) Then Throw New DirectoryNotFoundException(String.Format(AppSettingsStrings.ErrDirectoryNotFound, searchDirectory))


		Dim impFilePath As String = ""
		Dim searchdir As New IO.DirectoryInfo(searchDirectory)
		For Each file As FileInfo In searchdir.EnumerateFiles("*.dbdmp")
			' The first .dbdmp file whose name starts with the prefix is taken, ignoring case
			' under the current culture. Enumeration order is not fixed, so with several matches
			' the chosen file is not predictable.
			If file.Name.StartsWith(impFileNameStartsWith, StringComparison.CurrentCultureIgnoreCase) Then
				impFilePath = file.FullName
				Exit For
			End If
		Next

		If Not String.IsNullOrWhiteSpace(impFilePath) Then
			' A found file is deleted after a successful import unless dontDeleteFile is True.
			Return StartAutoImport(impFilePath, Not dontDeleteFile)
		Else
			' With no matching file, this falls back to the default settings dump.
			Return StartAutoImport()
		End If
	End Function

	Private Function StartAutoImport() As Boolean

		If Not AutoImportEnabled Then Return False

		' The default dump is imported when ShouldImportFile says so for this id and path. It is
		' also imported when there are no root modules, because an empty module tree is treated as
		' an uninitialised database.
		If DS.SysDBInfo.ShouldImportFile(DefaultSysParamsZipFileId, DefaultSysParamsZipFilePath) Then
			Return StartAutoImport(DefaultSysParamsZipFilePath)

		ElseIf RootSystemModules.Count = 0 Then
			Return StartAutoImport(DefaultSysParamsZipFilePath)
		End If

		Return False
	End Function

	Private Function StartAutoImport(ByVal impFilePath As String, Optional ByVal deleteFile As Boolean = False) As Boolean
		' A missing or empty path returns False instead of throwing, so a missing default dump
		' does not count as an error.
		If String.IsNullOrWhiteSpace(impFilePath) Then Return False
		If Not File.Exists(impFilePath) Then Return False
		Dim success As Boolean = Api.ExportImport.ExportImportManager.ExecuteImport(New Api.ExportImport.Dataflow() With {.FilePath = impFilePath},
			Application, True, False, 4)
		If success Then
			' Every successful import is registered under the default dump's id with the path
			' actually imported, including a file found by the search.
			DS.SysDBInfo.RegisterFileImport(DefaultSysParamsZipFileId, impFilePath)
			If deleteFile Then
				' File.Delete throws on a read-only file, so the attributes are cleared first.
				System.IO.File.SetAttributes(impFilePath, System.IO.FileAttributes.Normal)
				File.Delete(impFilePath)
			End If

			Return True
		End If

		' A failed import leaves the file in place and unregistered.
		Return False
	End Function


	''' <summary>
	''' Creates a new instance of an Api.AppSettings.AppSettingsManager object.
	''' </summary>
	Public Sub New(ByVal application As IApplication)
		MyBase.New(Gallanix.Dal.GallanixDataSet.GetInstance)
		_application = application
	End Sub

	Private _application As IApplication
	Public ReadOnly Property Application() As IApplication Implements IAppSettingsManager.Application
		Get
			Return _application
		End Get
	End Property

	Public Property CurrentUser() As String Implements IAppSettingsManager.CurrentUser
		Get
			' The user, company and financial year live on the dataset DS, not in this manager.
			Return DS.CurrentUser
		End Get
		Set(ByVal Value As String)
			DS.CurrentUser = Value
		End Set
	End Property

	Public Property CompanyNr() As Integer Implements IAppSettingsManager.CompanyNr
		Get
			Return DS.CompanyNr
		End Get
		Set(ByVal Value As Int32)
			DS.CompanyNr = Value
		End Set
	End Property

	Public Property FinYearNr() As Integer Implements IAppSettingsManager.FinYearNr
		Get
			Return DS.FinYearNr
		End Get
		Set(ByVal Value As Int32)
			DS.FinYearNr = Value
		End Set
	End Property

#Region " Domain-Collections "

#Region " Browserdefinitions "

	''' <summary>
	''' Gets the Api.AppSettings.Browserdefinitions table object.
	''' </summary>
	''' <returns>A Api.AppSettings.Browserdefinitions table containing Api.AppSettings.Browserdefinition entity objects.</returns>
	''' <remarks>The Browserdefinitions table object can be used via a BindingSource to display a list of entities in a windows form via data-binding.</remarks>
	Public ReadOnly Property Browserdefinitions() As Browserdefinitions
		Get
			' Created once per manager and cached under the collection name; later reads return
			' the same instance.
			If MyBase.GetCollection("Browserdefinitions") Is Nothing Then MyBase.SetCollection("Browserdefinitions", New Browserdefinitions(Me))
			Return DirectCast(MyBase.GetCollection("Browserdefinitions"), Browserdefinitions)
		End Get
	End Property

	''' <summary>
	''' Gets the Api.AppSettings.Browserdefinitions table object.
	''' </summary>
	''' <returns>A Api.AppSettings.Browserdefinitions table containing Api.AppSettings.Browserdefinition entity objects.</returns>
	''' <remarks>The Browserdefinitions table object can be used via a BindingSource to display a list of entities in a windows form via data-binding.</remarks>
	Default Public ReadOnly Property BrowserdefinitionsNld(ByVal noLoadData As Boolean) As Browserdefinitions
		Get
			' Cached under a single key regardless of the argument. noLoadData only takes effect
			' on the first call, and later calls return that first instance whatever is passed. As
			' the default property, it also answers manager(flag).
			If MyBase.GetCollection("BrowserdefinitionsNld") Is Nothing Then MyBase.SetCollection("BrowserdefinitionsNld", New Browserdefinitions(Me, noLoadData))
			Return DirectCast(MyBase.GetCollection("BrowserdefinitionsNld"), Browserdefinitions)
		End Get
	End Property

#End Region

#Region " SystemParameters "

	''' <summary>
	''' Gets the Api.AppSettings.SystemParameters table object.
	''' </summary>
	''' <returns>A Api.AppSettings.SystemParameters table containing Api.AppSettings.SystemParameter entity objects.</returns>
	''' <remarks>The SystemParameters table object can be used via a BindingSource to display a list of entities in a windows form via data-binding.</remarks>
	Public ReadOnly Property SystemParameters() As SystemParameters
		Get
			If MyBase.GetCollection("SystemParameters") Is Nothing Then MyBase.SetCollection("SystemParameters", New SystemParameters(Me))
			Return DirectCast(MyBase.GetCollection("SystemParameters"), SystemParameters)
		End Get
	End Property

	''' <summary>
	''' Gets the Api.AppSettings.SystemParameters table object.
	''' </summary>
	''' <returns>A Api.AppSettings.SystemParameters table containing Api.AppSettings.SystemParameter entity objects.</returns>
	''' <remarks>The SystemParameters table object can be used via a BindingSource to display a list of entities in a windows form via data-binding.</remarks>
	Public ReadOnly Property SystemParametersNld(ByVal noLoadData As Boolean) As SystemParameters
		Get
			' Like BrowserdefinitionsNld, only the first call's noLoadData is honoured.
			If MyBase.GetCollection("SystemParametersNld") Is Nothing Then MyBase.SetCollection("SystemParametersNld", New SystemParameters(Me, noLoadData))
			Return DirectCast(MyBase.GetCollection("SystemParametersNld"), SystemParameters)
		End Get
	End Property

#End Region

#Region " GlobalVars "

	''' <summary>
	''' Gets the Api.AppSettings.GlobalVars table object.
	''' </summary>
	''' <returns>A Api.AppSettings.GlobalVars table containing Api.AppSettings.GlobalVar entity objects.</returns>
	''' <remarks>The GlobalVars table object can be used via a BindingSource to display a list of entities in a windows form via data-binding.</remarks>
	Public ReadOnly Property GlobalVars() As GlobalVars
		Get
			If MyBase.GetCollection("GlobalVars") Is Nothing Then MyBase.SetCollection("GlobalVars", New GlobalVars(Me))
			Return DirectCast(MyBase.GetCollection("GlobalVars"), GlobalVars)
		End Get
	End Property

	''' <summary>
	''' Gets the Api.AppSettings.GlobalVars table object.
	''' </summary>
	''' <returns>A Api.AppSettings.GlobalVars table containing Api.AppSettings.GlobalVar entity objects.</returns>
	''' <remarks>The GlobalVars table object can be used via a BindingSource to display a list of entities in a windows form via data-binding.</remarks>
	Public ReadOnly Property GlobalVarsNld(ByVal noLoadData As Boolean) As GlobalVars
		Get
			' Only the first call's noLoadData is honoured; later calls reuse the cached instance.
			If MyBase.GetCollection("GlobalVarsNld") Is Nothing Then MyBase.SetCollection("GlobalVarsNld", New GlobalVars(Me, noLoadData))
			Return DirectCast(MyBase.GetCollection("GlobalVarsNld"), GlobalVars)
		End Get
	End Property

#End Region

#Region " SystemModules "

	''' <summary>
	''' Gets the Api.AppSettings.SystemModules table object.
	''' </summary>
	''' <returns>A Api.AppSettings.SystemModules table containing Api.AppSettings.SystemModule entity objects.</returns>
	''' <remarks>The SystemModules table object can be used via a BindingSource to display a list of entities in a windows form via data-binding.</remarks>
	Public ReadOnly Property SystemModules() As SystemModules
		Get
			If MyBase.GetCollection("SystemModules") Is Nothing Then MyBase.SetCollection("SystemModules", New SystemModules(Me))
			Return DirectCast(MyBase.GetCollection("SystemModules"), SystemModules)
		End Get
	End Property

	''' <summary>
	''' Gets the Api.AppSettings.SystemModules table object.
	''' </summary>
	''' <returns>A Api.AppSettings.SystemModules table containing Api.AppSettings.SystemModule entity objects.</returns>
	''' <remarks>The SystemModules table object can be used via a BindingSource to display a list of entities in a windows form via data-binding.</remarks>
	Public ReadOnly Property SystemModulesNld(ByVal noLoadData As Boolean) As SystemModules
		Get
			' Separate cache from RootSystemModules and SystemModules; only the first call's
			' noLoadData is honoured.
			If MyBase.GetCollection("SystemModulesNld") Is Nothing Then MyBase.SetCollection("SystemModulesNld", New SystemModules(Me, noLoadData))
			Return DirectCast(MyBase.GetCollection("SystemModulesNld"), SystemModules)
		End Get
	End Property

#End Region

#Region " SystemParameterDatas "

	''' <summary>
	''' Gets the Api.AppSettings.SystemParameterDatas table object.
	''' </summary>
	''' <returns>A Api.AppSettings.SystemParameterDatas table containing Api.AppSettings.SystemParameterData entity objects.</returns>
	''' <remarks>The SystemParameterDatas table object can be used via a BindingSource to display a list of entities in a windows form via data-binding.</remarks>
	Public ReadOnly Property SystemParameterDatas() As SystemParameterDatas
		Get
			If MyBase.GetCollection("SystemParameterDatas") Is Nothing Then MyBase.SetCollection("SystemParameterDatas", New SystemParameterDatas(Me))
			Return DirectCast(MyBase.GetCollection("SystemParameterDatas"), SystemParameterDatas)
		End Get
	End Property

	''' <summary>
	''' Gets the Api.AppSettings.SystemParameterDatas table object.
	''' </summary>
	''' <returns>A Api.AppSettings.SystemParameterDatas table containing Api.AppSettings.SystemParameterData entity objects.</returns>
	''' <remarks>The SystemParameterDatas table object can be used via a BindingSource to display a list of entities in a windows form via data-binding.</remarks>
	Public ReadOnly Property SystemParameterDatasNld(ByVal noLoadData As Boolean) As SystemParameterDatas
		Get
			' Only the first call's noLoadData is honoured.
			If MyBase.GetCollection("SystemParameterDatasNld") Is Nothing Then MyBase.SetCollection("SystemParameterDatasNld", New SystemParameterDatas(Me, noLoadData))
			Return DirectCast(MyBase.GetCollection("SystemParameterDatasNld"), SystemParameterDatas)
		End Get
	End Property

#End Region

#Region " IAppSettingsManager "

	''' <summary>
	''' The interface members forward to the public properties, so both routes share the same cached
	''' collections.
	''' </summary>
	Private ReadOnly Property IAppSettingsManager_Browserdefinitions As IDataTableObject Implements IAppSettingsManager.Browserdefinitions
		Get
			Return Me.Browserdefinitions
		End Get
	End Property

	Private ReadOnly Property IAppSettingsManager_Browserdefinitions(ByVal noLoadData As Boolean) As IDataTableObject Implements IAppSettingsManager.Browserdefinitions
		Get
			Return Me.BrowserdefinitionsNld(noLoadData)
		End Get
	End Property

	Private ReadOnly Property IAppSettingsManager_SystemParameters As IDataTableObject Implements IAppSettingsManager.SystemParameters
		Get
			Return Me.SystemParameters
		End Get
	End Property

	Private ReadOnly Property IAppSettingsManager_SystemParameters(ByVal noLoadData As Boolean) As IDataTableObject Implements IAppSettingsManager.SystemParameters
		Get
			Return Me.SystemParametersNld(noLoadData)
		End Get
	End Property

	Private ReadOnly Property IAppSettingsManager_GlobalVars As IDataTableObject Implements IAppSettingsManager.GlobalVars
		Get
			Return Me.GlobalVars
		End Get
	End Property

	Private ReadOnly Property IAppSettingsManager_GlobalVars(ByVal noLoadData As Boolean) As IDataTableObject Implements IAppSettingsManager.GlobalVars
		Get
			Return Me.GlobalVarsNld(noLoadData)
		End Get
	End Property

	Private ReadOnly Property IAppSettingsManager_SystemModules As IDataTableObject Implements IAppSettingsManager.SystemModules
		Get
			Return Me.SystemModules
		End Get
	End Property

	Private ReadOnly Property IAppSettingsManager_SystemModules(ByVal noLoadData As Boolean) As IDataTableObject Implements IAppSettingsManager.SystemModules
		Get
			Return Me.SystemModulesNld(noLoadData)
		End Get
	End Property

	Private ReadOnly Property IAppSettingsManager_SystemParameterDatas As IDataTableObject Implements IAppSettingsManager.SystemParameterDatas
		Get
			Return Me.SystemParameterDatas
		End Get
	End Property

	Private ReadOnly Property IAppSettingsManager_SystemParameterDatas(ByVal noLoadData As Boolean) As IDataTableObject Implements IAppSettingsManager.SystemParameterDatas
		Get
			Return Me.SystemParameterDatasNld(noLoadData)
		End Get
	End Property

#End Region

#End Region

#End Region

End Class
