' View model for the system-parameter editor: it wraps the AppSettingsManager's SystemParameters
' collection, sorts the view by module and sort number, and filters it by SelModuleNbr. Selection
' runs through SelParameter, which is kept in step with the base class's Current, and the
' PropertyChanged handler on the selected parameter reacts to a changed ModuleNbr. For a grouped
' parameter it moves the whole group; for an ungrouped one it gives a new sort number and saves.
' Module methods open SystemModuleWindow as a dialog, then save or cancel, then reload
' SystemModules and the root modules. Four commands export, import, write Markdown and generate
' code, each remembering its last path in My.Settings.
Imports System.ComponentModel
Imports System.IO
Imports System.Windows
Imports System.Windows.Input
Imports Api.AppSettings
Imports Api.ExportImport
Imports Ixtelix.Data
Imports Ixtelix.Data.Windows.Tools
Imports Ixtelix.UserManagement.Api
Imports Ixtelix.Windows.Tools
Imports Microsoft.Win32
Imports UI.Common

Public Class SystemParametersViewModel
  Inherits Ixtelix.Windows.Controls.Core.MainViewModel
#Region "Fields"
  Private _settingsManager As AppSettingsManager
  Private _selModuleNbr As Integer
  ''' <summary>
  ''' WithEvents ties the handler at the ModuleNbr logic to whichever parameter is assigned here;
  ''' assigning a new one stops events from the previous one.
  ''' </summary>
  Private WithEvents _selParameter As SystemParameter
  ''' <summary>
  ''' Shared across all instances, this flag stops the handler from running its group logic again
  ''' while it changes ModuleNbr itself, as at the loop and in the Cancel branch.
  ''' </summary>
  Private Shared _changeModuleInProgress As Boolean

#End Region ' Fields

#Region "Konstruktor"

  Public Sub New(settingsManager As AppSettingsManager)
    MyBase.New(settingsManager.SystemParameters)

    If settingsManager Is Nothing Then
      Throw New ArgumentNullException("settingsManager")
    End If

    _settingsManager = settingsManager

    ' Sorts by module first, then SortNbr within a module, so (ModuleNbr, SortNbr) pairs (2,1),
    ' (1,5), (1,2) show as (1,2), (1,5), (2,1).
    CollectionView.SortDescriptions.Add(New SortDescription("ModuleNbr", ListSortDirection.Ascending))
    CollectionView.SortDescriptions.Add(New SortDescription("SortNbr", ListSortDirection.Ascending))
  End Sub

#End Region ' Konstruktor

#Region "Properties"

  Public ReadOnly Property SettingsManager() As AppSettingsManager
    Get
      Return _settingsManager
    End Get
  End Property

  Public Property SelModuleNbr() As Integer
    Get
      Return _selModuleNbr
    End Get
    Set(ByVal modulNbr As Integer)
      ' An unchanged value returns early, so no notification is raised and the filter is not
      ' reapplied.
      If _selModuleNbr = modulNbr Then Return
      _selModuleNbr = modulNbr
      ' This goes through the overridden OnPropertyChanged, which reapplies the module filter.
      OnPropertyChanged("SelModuleNbr")
    End Set
  End Property

  Public Property SelParameter() As SystemParameter
    Get
      ' The getter reads Current, not _selParameter; the field only carries the event
      ' subscription.
      Return TryCast(Current, SystemParameter)
    End Get
    Set(value As SystemParameter)
      ' Setting Current can lead back here through OnPropertyChanged("Current") or CurrentChanged;
      ' the equality check ends that round trip.
      If _selParameter = value Then Return
      _selParameter = value
      Current = _selParameter
      OnPropertyChanged("SelParameter")
    End Set
  End Property

  ''' <summary>
  ''' Acts only on a ModuleNbr change of a saved (not new) parameter. A grouped parameter asks
  ''' whether the whole group should move. OK moves the group, and Cancel restores OldModuleNbr. An
  ''' ungrouped parameter is simply renumbered and saved.
  ''' </summary>
  Private Sub _selParameter_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles _selParameter.PropertyChanged
    'Wenn der Parameter Mitglied einer Gruppe ist und gleichzeitig das Modul geändert wird,
    'müssen alle Parameter der Gruppe das gleiche Modul haben
    If SelParameter IsNot Nothing AndAlso Not SelParameter.IsNew AndAlso e.PropertyName = "ModuleNbr" Then
      ' A GroupingNbr of 0 means the parameter belongs to no group.
      If SelParameter.GroupingNbr <> 0 Then
        'Nur einmal ausführen, bis diese Prozedur zu ende ist (Property SelParameter wird später umgesetzt, dann verarbeitet)
        If _changeModuleInProgress Then Return
        ' Set before the message box, because the later ModuleNbr assignments on SelParameter
        ' raise this event again.
        _changeModuleInProgress = True

        Dim result As MessageBoxResult = MessageBox.Show(AppSettingsStrings.MsgTextParameterHasGroupChangeModuleForAll, AppSettingsStrings.MsgTitleSystemParameter, MessageBoxButton.OKCancel, MessageBoxImage.Exclamation)

        Select Case result
          Case MessageBoxResult.OK
            ' The group gets a new grouping number in the target module rather than keeping its
            ' old one.
            Dim newGroupNbr As Integer = SettingsManager.SystemParameters.GetNextGroupingNbr(SelParameter)

            'Alle anderen Parameter suchen (alte Modulnummer + bereits alte Gruppennummer)
            Dim allGroupedParams = (From itm In SettingsManager.SystemParameters Where (itm.ModuleNbr = SelParameter.OldModuleNbr AndAlso itm.GroupingNbr = SelParameter.GroupingNbr)).ToList()
            ' SelParameter already has the new ModuleNbr, so the query on OldModuleNbr does not
            ' return it, and it is added by hand.
            allGroupedParams.Add(SelParameter) 'Der gerade geänderte auch hinzufügen

            'Für jeden Parameter einer neuen Gruppe und einem Modul hinzufügen
            For Each itm In allGroupedParams
              itm.GroupingNbr = newGroupNbr
              ' Assigning ModuleNbr to SelParameter itself re-raises this handler, which returns
              ' at the flag check.
              itm.ModuleNbr = SelParameter.ModuleNbr
              ' Each item's sort number is computed from SelParameter, not from itm.
              itm.SortNbr = SettingsManager.SystemParameters.GetNextSortNbr(SelParameter)
            Next
            ' The whole collection is saved, since several parameters changed; afterwards the old
            ' module's sort numbers are recounted and the data reloaded.
            SettingsManager.SystemParameters.Save(False)
            SelParameter.NewCountForSortNbr(SelParameter.OldModuleNbr)
            RefreshParameters()
          Case MessageBoxResult.Cancel
            ' Restoring the old module raises PropertyChanged again, which the flag absorbs;
            ' Cancel then reverts the parameter's other edits.
            SelParameter.ModuleNbr = SelParameter.OldModuleNbr
            Cancel()
        End Select

        ' Reset on both branches; a message box closed without a button returns Cancel for
        ' OKCancel.
        _changeModuleInProgress = False
      Else
        ' Ungrouped case: new sort number in the new module, recount of the old module, then Save,
        ' which validates through CheckData first.
        SelParameter.SortNbr = SettingsManager.SystemParameters.GetNextSortNbr(SelParameter)
        SelParameter.NewCountForSortNbr(SelParameter.OldModuleNbr)
        Save()
      End If
    End If
  End Sub

#End Region ' Properties

#Region "Methods"

  ''' <summary>
  ''' CallerMemberName fills the name when called without an argument. After the base raises the
  ''' event, "SelModuleNbr" reapplies the filter and "Current" resyncs SelParameter.
  ''' </summary>
  Protected Overloads Overrides Sub OnPropertyChanged(<System.Runtime.CompilerServices.CallerMemberName()> Optional propertyName As String = Nothing)
    MyBase.OnPropertyChanged(propertyName)

    Select Case propertyName
      Case "SelModuleNbr"
        FilterCollectionView()
      Case "Current"
        SelParameter = TryCast(Current, SystemParameter)
    End Select
  End Sub

  ''' <summary>
  ''' Duplicates the "Current" case above; the equality check in the SelParameter setter makes the
  ''' second assignment a no-op.
  ''' </summary>
  Private Sub SystemParametersViewModel_CurrentChanged(sender As Object, e As EventArgs) Handles Me.CurrentChanged
    SelParameter = TryCast(Current, SystemParameter)
  End Sub

  Private Sub FilterCollectionView()
    Dim filter As Predicate(Of Object) = Function(item As Object)
                                           Return FilterParameters(item)
                                         End Function

    ' Clearing first and then assigning makes the view re-evaluate every item against the current
    ' SelModuleNbr.
    CollectionView.Filter = Nothing
    CollectionView.Filter = filter
  End Sub

  Private Function FilterParameters(obj As Object) As Boolean
    Dim parameter As SystemParameter = TryCast(obj, SystemParameter)

    If parameter Is Nothing Then Return False
    ' 0 means no module is selected, so all parameters show; with SelModuleNbr 3, only parameters
    ' with ModuleNbr 3 pass.
    If SelModuleNbr = 0 Then Return True
    Return (parameter.ModuleNbr = SelModuleNbr)
  End Function

  ''' <summary>
  ''' Reloads the underlying collection, then reapplies the filter so the view matches the reloaded
  ''' data.
  ''' </summary>
  Public Sub RefreshParameters()
    'Refresh SystemParameters
    DirectCast(ItemsSource, Api.AppSettings.SystemParameters).Refresh()

    FilterCollectionView()
  End Sub

  ''' <summary>
  ''' Deletion is refused when the module has child modules or parameters; for example, a module
  ''' with no children but one parameter shows the message and returns False.
  ''' </summary>
  Public Function DeleteModule(selModule As SystemModule) As Boolean
    If selModule Is Nothing Then
      Throw New ArgumentNullException("selModule")
    End If

    'Das Modul kann nicht gelöscht werden, wenn darunter ein Modul hängt oder der Modul schon verwendet wird.
    If selModule.SystemModules.Count > 0 OrElse selModule.Parameters.Count > 0 Then
      MessageBox.Show(AppSettingsStrings.MsgTextModuleCanNotBeDeleted, AppSettingsStrings.MsgTitleSystemModule, MessageBoxButton.OK, MessageBoxImage.Exclamation)
      Return False
    End If

    'ParentID auslesen, da Modul nach .Delete() technisch ungültig ist
    Dim parentNbr As Integer = selModule.ParentModuleNbr.GetValueOrDefault

    ' The refresh below runs whether or not deletion succeeded or was declined.
    Dim result As Boolean = DataUIHelper.DeleteWithMsg(selModule, AppSettingsStrings.MsgTitleSystemModule)
    'Root-Module werden nicht gelöscht, man darf sie auch nicht löschen, sind aber DeleteFlag. Dennoch müssen die
    'Systemmodule und die RootSystemModules neu geladen werden.
    SettingsManager.SystemModules.Refresh()
    SettingsManager.ResetRootModules()

    If result Then
      'Aktuellen Module auswählen, da eben gelöschter Modul kopiert wurde und undefinierte Daten enthalten kann.
      SelModuleNbr = parentNbr
    End If

    Return result
  End Function

  ''' <summary>
  ''' Placement: with no selection the new module becomes a root. When the selected module is a root
  ''' (ParentModuleNbr Nothing or 0), the new one becomes its child. Otherwise it becomes a sibling
  ''' under the selected module's parent.
  ''' </summary>
  Public Function AddModule(selectedModule As SystemModule, owner As Window) As SystemModule
    Dim newModule As SystemModule

    If selectedModule Is Nothing Then
      newModule = SettingsManager.RootSystemModules.AddNew
    ElseIf selectedModule.ParentModuleNbr.GetValueOrDefault = 0 Then
      newModule = selectedModule.SystemModules.AddNew

    Else
      newModule = selectedModule.ParentModule.SystemModules.AddNew
    End If

    Dim win As New SystemModuleWindow
    win.DataContext = newModule
    win.Owner = owner
    Dim result As Boolean? = win.ShowDialog

    ' A declined dialog discards the new module through Cancel and returns Nothing.
    If result <> True Then
      newModule.Cancel()
      Return Nothing
    End If

    ' Saved before the reload so the refreshed SystemModules and root modules include it.
    newModule.Save(False)
    SettingsManager.SystemModules.Refresh()
    SettingsManager.ResetRootModules()

    ' Selecting the new module number filters the parameter list to that module.
    SelModuleNbr = newModule.ModuleNbr

    ' The result is looked up by number in RootSystemModules after the reset, so the caller gets
    ' the object from that tree rather than newModule.
    Return FindModule(SettingsManager.RootSystemModules, SelModuleNbr)
  End Function

  ''' <summary>
  ''' Depth-first search: each level is checked before recursing into every module's SystemModules;
  ''' it returns Nothing when modules is Nothing or no match exists.
  ''' </summary>
  Private Function FindModule(modules As IEnumerable(Of SystemModule), moduleNbr As Integer) As SystemModule
    If modules Is Nothing Then Return Nothing
    Dim foundModule = (From itm In modules Where itm.ModuleNbr = moduleNbr).FirstOrDefault

    If foundModule IsNot Nothing Then Return foundModule

    For Each itm In modules
      foundModule = FindModule(itm.SystemModules, moduleNbr)

      If foundModule IsNot Nothing Then Return foundModule
    Next

    Return Nothing
  End Function

  ''' <summary>
  ''' Same dialog as AddModule but with EditMode set; a declined dialog reverts edits with Cancel,
  ''' and the module lists are reloaded in both cases.
  ''' </summary>
  Public Sub EditModule(selectedModule As SystemModule, owner As Window)
    If selectedModule Is Nothing Then Return

    Dim win As New SystemModuleWindow
    win.DataContext = selectedModule
    win.EditMode = True
    win.Owner = owner
    Dim result As Boolean? = win.ShowDialog

    If result <> True Then
      selectedModule.Cancel()
    Else
      selectedModule.Save(False)
    End If

    SettingsManager.SystemModules.Refresh()
    SettingsManager.ResetRootModules()
  End Sub

  ''' <summary>
  ''' Creates a text-typed parameter, places it in the selected module when there is one, numbers it
  ''' and selects it; the result is always True.
  ''' </summary>
  Public Overrides Function CreateNew() As Boolean
    Dim success As Boolean = False

    'Neuen Parameter erstellen
    Dim itm As SystemParameter = DirectCast(ItemsSource, Api.AppSettings.SystemParameters).AddNew

    'Neue Parameter sind standardmäßig vom Typ "Zeichenfolge"
    itm.ValueType = Api.AppSettings.SystemParameter.ValueTypes.Text

    'Wenn momentan ein Modul ausgewählt ist, dann wird das neue Item diesem Modul
    'zugewiesen, und nicht zu den unzugewiesenen Elementen.
    If SelModuleNbr <> 0 Then
      ' ModuleNbr is set before GetNextSortNbr so the number is taken for this module and the new
      ' item passes the filter; with SelModuleNbr 0 the module is left as AddNew set it.
      itm.ModuleNbr = SelModuleNbr
      'Filter aktualisieren
      FilterCollectionView()
    End If

    'Neue SortierNr. vergeben
    itm.SortNbr = SettingsManager.SystemParameters.GetNextSortNbr(itm)

    ' Selecting it also makes it Current.
    SelParameter = itm
    success = True

    Return success
  End Function

  Public Overrides Function Save() As Boolean
    ' Nothing selected, or data failing CheckData, returns False without saving.
    If SelParameter Is Nothing Then Return False

    Dim success As Boolean = False

    If DataUIHelper.CheckData(SelParameter, AppSettingsStrings.MsgTitleSystemParameter, False, False) Then
      UIHelper.SetWaitCursor()
      success = SelParameter.Save(False)
      ' The filter is reapplied because a saved change of ModuleNbr can move the parameter out of
      ' the selected module.
      FilterCollectionView()
      UIHelper.RemoveWaitCursor()
    End If

    Return success
  End Function

  Public Overrides Function Cancel() As Boolean
    ' Returns True whenever a parameter is selected; the filter is reapplied since reverting may
    ' restore a different ModuleNbr.
    If SelParameter Is Nothing Then Return False

    UIHelper.SetWaitCursor()
    SelParameter.Cancel()
    FilterCollectionView()
    UIHelper.RemoveWaitCursor()

    Return True
  End Function

  Public Overrides Function Delete() As Boolean
    If SelParameter Is Nothing Then Return False

    Dim success As Boolean = False
    ' Captured before Delete so the module's sort numbers can be recounted afterwards.
    Dim paramModuleNbr = SelParameter.ModuleNbr

    'wenn Parameter irgendwo verwendet wird, dann frage nach, ob es wirklich gelöscht werden soll
    If SelParameter.IsUsed Then
      ' A parameter in use needs two Yes answers before it is deleted; answering No to either
      ' leaves success False.
      Dim result As MessageBoxResult = MessageBox.Show(String.Format(AppSettingsStrings.MsgQuestionParameterIsUsed, SelParameter.DisplayText), AppSettingsStrings.MsgTitleSystemParameter, MessageBoxButton.YesNo, MessageBoxImage.Exclamation)
      If result = MessageBoxResult.Yes Then
        Dim result2 As MessageBoxResult = MessageBox.Show(GlobalStrings.MsgQuestionAreYouDelete, AppSettingsStrings.MsgTitleSystemParameter, MessageBoxButton.YesNo, MessageBoxImage.Exclamation)
        If result2 = MessageBoxResult.Yes Then
          'das Item löschen:
          SelParameter.Delete()
          ' After deleting, NewCountForSortNbr runs for the parameter's module and the whole
          ' collection is saved.
          SelParameter.NewCountForSortNbr(paramModuleNbr)
          ' Saves the whole collection so the delete and the recounted sort numbers are stored
          ' together.
          DirectCast(ItemsSource, Api.AppSettings.SystemParameters).Save(False)
          FilterCollectionView()
          success = True

        End If
      End If
    Else
      ' Unused parameters go through DeleteWithMsg, and its result decides whether the recount and
      ' save follow.
      success = DataUIHelper.DeleteWithMsg(SelParameter, AppSettingsStrings.MsgTitleSystemParameter)
      If success Then
        SelParameter.NewCountForSortNbr(paramModuleNbr)
        DirectCast(ItemsSource, Api.AppSettings.SystemParameters).Save(False)
        FilterCollectionView()
      End If
    End If
    Return success
  End Function

  Private _Export As ICommand
  Public ReadOnly Property ExportCommand() As ICommand
    Get
      ' Created once on first access; its can-execute function always returns True.
      If _Export Is Nothing Then _Export = New UMRelayCommand(Me.GetType().Name,
                                                              New Action(AddressOf Export),
                                                              Function() True, NameOf(ExportCommand))
      Return _Export

    End Get
  End Property

  ''' <summary>
  ''' Alle Systemparameter in Datei exportieren.
  ''' </summary>
  Private Sub Export()
    Dim save As SaveFileDialog = New SaveFileDialog()
    save.Title = "Exportdatei speichern unter..."
    save.Filter = "DBDMP files (*.dbdmp)|*.dbdmp"
    save.FileName = "DefaultSysParam.dbdmp" 'So wird der vorgefertigte Dateiname benannt

    'Standard-Ordner festlegen, danach (ShowDialog().GetValueOrDefault()) ruft es den ausgewählten Ordner (save.FileName) auf
    If String.IsNullOrWhiteSpace(My.Settings.Default.LastExprtSysPrmFilePath) OrElse Not Directory.Exists(My.Settings.Default.LastExprtSysPrmFilePath) Then
      ' Falls back to the user's documents folder when the stored folder is empty or no longer
      ' exists.
      save.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
    Else
      save.InitialDirectory = My.Settings.Default.LastExprtSysPrmFilePath
    End If

    If save.ShowDialog().GetValueOrDefault() Then
      ' Only the folder is stored, not the file name.
      My.Settings.Default.LastExprtSysPrmFilePath = Path.GetDirectoryName(save.FileName)
      My.Settings.Default.Save()

      ' The success message appears only when ExecuteExport returns True; a False result shows
      ' nothing here.
      If ExportImportManager.ExecuteExport(save.FileName, SettingsManager.Application) Then
        MessageBox.Show("Systemparameter erfolgreich exportiert.", AppSettingsStrings.PropertyWindowTitle, MessageBoxButton.OK, MessageBoxImage.Information)
      End If
    End If
  End Sub

  Private _Import As ICommand
  Public ReadOnly Property ImportCommand() As ICommand
    Get
      If _Import Is Nothing Then _Import = New UMRelayCommand(Me.GetType().Name,
                                                              New Action(AddressOf Import),
                                                              Function() True, NameOf(ImportCommand))
      Return _Import

    End Get
  End Property

  ''' <summary>
  ''' Alle Systemparameter aus Datei importieren.
  ''' </summary>
  Private Sub Import()
    ' EnsureFileExists is False, so the dialog accepts a name that need not exist; the last folder
    ' is remembered as for export.
    Dim dlg As New Microsoft.WindowsAPICodePack.Dialogs.CommonOpenFileDialog With {
                  .Title = "Importdatei auswählen",
                  .EnsureFileExists = False,
                  .EnsurePathExists = True
                  }

    If String.IsNullOrWhiteSpace(My.Settings.Default.LastImprtSysPrmFilePath) OrElse Not Directory.Exists(My.Settings.Default.LastImprtSysPrmFilePath) Then
      dlg.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
    Else
      dlg.InitialDirectory = My.Settings.Default.LastImprtSysPrmFilePath
    End If

    If dlg.ShowDialog() = Microsoft.WindowsAPICodePack.Dialogs.CommonFileDialogResult.Ok Then
      My.Settings.Default.LastImprtSysPrmFilePath = Path.GetDirectoryName(dlg.FileName)
      My.Settings.Default.Save()

      ' StartAutoImport gets folder and file name separately; on success the parameters are
      ' requeried so the view shows imported values.
      If SettingsManager.StartAutoImport(Path.GetDirectoryName(dlg.FileName), Path.GetFileName(dlg.FileName), False) Then
        SettingsManager.SystemParameters.Requery()
        MessageBox.Show("Systemparameter erfolgreich importiert.", AppSettingsStrings.PropertyWindowTitle, MessageBoxButton.OK, MessageBoxImage.Information)
      End If
    End If
  End Sub

  Private _CreateDocu As ICommand
  Public ReadOnly Property CreateDocuCommand() As ICommand
    Get
      If _CreateDocu Is Nothing Then _CreateDocu = New UMRelayCommand(Me.GetType().Name,
                                                              New Action(AddressOf CreateDocu),
                                                              Function() True, NameOf(CreateDocuCommand))
      Return _CreateDocu

    End Get
  End Property

  ''' <summary>
  ''' Markdown-Datei über ausgewählten Parameter erstellen.
  ''' </summary>
  Private Sub CreateDocu()
    ' Unlike the other commands, the full file path is stored, and it is reused as the default
    ' file name next time.
    Dim saveFileDialog As New SaveFileDialog
    saveFileDialog.Title = "Markdown Datei speichern unter..."
    'DialogBox auf dem Ordner home der letzten Datei öffnen / von der letzten Datei übernehmen
    If Not String.IsNullOrWhiteSpace(My.Settings.Default.LastExportMdFilePath) AndAlso Directory.Exists(Path.GetDirectoryName(My.Settings.Default.LastExportMdFilePath)) Then
      saveFileDialog.InitialDirectory = Path.GetDirectoryName(My.Settings.Default.LastExportMdFilePath)
      saveFileDialog.FileName = My.Settings.Default.LastExportMdFilePath
    Else 'falls no data
      saveFileDialog.InitialDirectory = Environment.GetFolderPath(System.Environment.SpecialFolder.Personal)
      saveFileDialog.FileName = "UsedSysParams.md"
    End If
    'definition of wanted output format
    saveFileDialog.Filter = "Markdown-Datei (*.md)|*.md"
    saveFileDialog.FilterIndex = 0
    'Dialogbox anzeigen
    If saveFileDialog.ShowDialog().GetValueOrDefault() Then
      My.Settings.Default.LastExportMdFilePath = saveFileDialog.FileName
      My.Settings.Default.Save()

      'aufruf allgemein
      AppSettingsHelper.ExportToMarkdown(SettingsManager, saveFileDialog.FileName)

      MessageBox.Show("Markdown-Datei erfolgreich erstellt.", AppSettingsStrings.PropertyWindowTitle, MessageBoxButton.OK, MessageBoxImage.Information)
    End If

  End Sub

  Private _CreateSourceCode As ICommand
  Public ReadOnly Property CreateSourceCodeCommand() As ICommand
    Get
      ' Can-execute is False without a Window command parameter; that window becomes the owner of
      ' the folder dialog.
      If _CreateSourceCode Is Nothing Then _CreateSourceCode = New UMRelayCommand(Of Window)(Me.GetType().Name,
                                                                             New Action(Of Window)(AddressOf CreateSourceCode),
                                                                             Function(window As Window) If(window Is Nothing, False, True), NameOf(CreateSourceCodeCommand))

      Return _CreateSourceCode

    End Get
  End Property

  Private Sub CreateSourceCode(window As Window)
    ' Any exception from the dialog, saving settings or code generation is shown in a message box
    ' instead of propagating.
    Try
      Dim startFolder As String
      'wenn es nicht leer ist und es als Ordner existiert, dann starte mit diesem Ordner
      If String.IsNullOrWhiteSpace(My.Settings.Default.LastCodeFileFolder) OrElse Not Directory.Exists(My.Settings.Default.LastCodeFileFolder) Then
        startFolder = Environment.GetFolderPath(System.Environment.SpecialFolder.Personal)
      Else
        startFolder = My.Settings.Default.LastCodeFileFolder
      End If

      Dim dlg As New Microsoft.WindowsAPICodePack.Dialogs.CommonOpenFileDialog With {
                .Title = "Ordner für Code-Datei auswählen...",
                .EnsureFileExists = False,
                .EnsurePathExists = True,
                .IsFolderPicker = True,
                .InitialDirectory = startFolder
                }

      If dlg.ShowDialog(window) = Microsoft.WindowsAPICodePack.Dialogs.CommonFileDialogResult.Ok Then
        'nur den Folder speichern, nicht die xSource

        My.Settings.Default.LastCodeFileFolder = dlg.FileName
        My.Settings.Default.Save()

        ' The generator receives the whole SystemParameters collection and the chosen folder, not
        ' a file path.
        SourceCodeGeneration.GenerateSourceCode(SettingsManager.SystemParameters, dlg.FileName)

        MessageBox.Show("Code-Datei erfolgreich erstellt.", AppSettingsStrings.PropertyWindowTitle, MessageBoxButton.OK, MessageBoxImage.Information)
      End If
    Catch ex As Exception
      MsgBox("Eine Exeption wurde ausgelöst:" + vbCrLf + ex.Message)
    End Try
  End Sub

#End Region

End Class
