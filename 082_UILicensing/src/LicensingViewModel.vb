' Backs a licensing administration window. It lists license windows grouped and sorted for
' display, and shows the access entries of the selected window filtered by the current app type.
' Each access-type change on the selected entry is written straight to the persisted license
' module accesses. The constructor picks the initial app type from the loaded license code and
' hooks every root system module, so toggling its inactive flags saves the modules and asks the
' view to rebuild columns. Export and import commands move system modules and license module
' accesses to and from XML; import replaces all accesses and then rebuilds the view data through
' ReloadSettings.
Imports UI.Common
Imports Ixtelix.Windows.Controls.Core
Imports Ixtelix.Windows.Tools
Imports Api
Imports Api.AppSettings
Imports Api.Licensing
Imports Ixtelix.Data
Imports Ixtelix.UserManagement.Api
Imports Ixtelix.Windows.Controls
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports System.Text
Imports System.ComponentModel.DataAnnotations
Imports Ixtelix.LicReader
Imports System.Resources
Imports System.Windows
Imports System.Windows.Data
Imports System.Windows.Input

Public Class LicensingViewModel
    Implements INotifyPropertyChanged

#Region "Members"

    ''' <summary>
    ''' Built lazily by LicWindows; ReloadSettings resets it to Nothing so the next read rebuilds it
    ''' from the new access manager.
    ''' </summary>
    Private _LicWindows As ListCollectionView
    Private _selLicWindow As LicWindow
    Private _accessInfoManager As AccessInfoManager
    ''' <summary>
    ''' Declared WithEvents so AccessTypeChanged of whichever AccessInfo is currently selected
    ''' reaches _selAccessInfo_AccessTypeChanged; assigning a new object moves the handler to it.
    ''' </summary>
    Private WithEvents _selAccessInfo As AccessInfo
    Private _appType As Licensing.AppType
    Private _adminMode As Boolean
    ''' <summary>
    ''' Raised when the app type changes or a module's inactive flag flips, so the view can rebuild
    ''' columns that depend on them.
    ''' </summary>
    Public Event ColumnsUpdateEvent()

#End Region ' Members

#Region "Konstruktoren"

    ''' <summary>
    ''' Order matters: _App is set first because App and RootSysModules read through it, while
    ''' _LicensingManager is set only at the end, so LicensingManager and LicenseModuleAccesses
    ''' return Nothing until then.
    ''' </summary>
    Public Sub New(app As Api.Application)
        _App = app

        ' Set Default
        Dim curLicense As String
        ' Without a loaded license the code falls back to "3000", which the check below maps to
        ' disposal.
        If Not App.LicensingManager.LicReaderManager.License Is Nothing Then
            curLicense = App.LicensingManager.LicReaderManager.License.APPCode()
        Else
            curLicense = "3000" : 'fake for test purposes
        End If

        'RootSystemmodules
        If RootSysModules.Count = 0 Then
            MessageBox.Show("System Params is Empty", LicensingStrings.LicensingAdminWindowTitle, MessageBoxButton.OK, MessageBoxImage.Error)
        End If

        'Events für Sys Modules PropItemsChanged
        For Each module1 In RootSysModules
            AddHandler module1.PropertyChanged, AddressOf SysModule_PropertyChanged
        Next

        ' Only "3000" and "4000" are mapped; any other code leaves AppType at its default value.
        ' Setting it here raises ColumnsUpdateEvent before any outside handler can be attached.
        If curLicense = "3000" Then
            AppType = Licensing.AppType.disposal
        ElseIf curLicense = "4000" Then
            AppType = Licensing.AppType.Invocing_App
        End If

        'Add to AppType Dictionary
        AppTypeSource.Add(Licensing.AppType.disposal, "Disposal app")
        ' Maps each app type to its display label; Dictionary.Add throws on a duplicate key, so
        ' these entries are added once per instance.
        AppTypeSource.Add(Licensing.AppType.Invocing_App, "Invoicing app")

        _LicensingManager = app.LicensingManager
        ' ReloadSettings later replaces this instance with a fresh one so imported data is picked
        ' up.
        _accessInfoManager = New AccessInfoManager(app)
    End Sub

#End Region ' Konstruktoren

#Region "Eigenschaften"

    ''' <summary>
    ''' Gets the application for which the settings dialog is displayed.
    ''' </summary>
    Public ReadOnly Property App As Api.Application

        Get
            Return _App
        End Get
    End Property
    Private _App As Api.Application

    Public ReadOnly Property LicensingManager As LicensingManager
        Get
            Return _LicensingManager
        End Get
    End Property
    Private _LicensingManager As LicensingManager

    ''' <summary>
    ''' Reads through App rather than the cached _LicensingManager, so it already works inside the
    ''' constructor.
    ''' </summary>
    Public ReadOnly Property RootSysModules As SystemModules
        Get
            Return App.LicensingManager.RootSysModules
        End Get
    End Property

    Public ReadOnly Property AppTypeSource As New Dictionary(Of Licensing.AppType, String)

    Public ReadOnly Property AccessInfos As New CollectionViewSource
    Public ReadOnly Property AccessInfoManager As AccessInfoManager
        Get
            Return _accessInfoManager
        End Get
    End Property

    Public ReadOnly Property LicenseModuleAccesses As LicenseModuleAccesses
        Get
            ' The null-conditional yields Nothing while _LicensingManager is still unset.
            Return LicensingManager?.LicenseModuleAccesses
        End Get
    End Property

    Public ReadOnly Property LicWindows As ListCollectionView
        Get
            ' Built on first read; if AccessInfoManager is Nothing the property returns Nothing
            ' and tries again on the next read.
            If _LicWindows Is Nothing Then

                If Not Me.AccessInfoManager Is Nothing Then
                    ' ToList takes a snapshot, so windows added to the manager later are not seen
                    ' until _LicWindows is reset.
                    _LicWindows = New ListCollectionView(Me.AccessInfoManager.LicWindows.ToList)

                    ' Groups by GroupName and orders by SortOrderMenu ascending; both are property
                    ' names resolved at run time, so renaming them on LicWindow breaks grouping
                    ' and sorting without a compile error.
                    _LicWindows.GroupDescriptions.Add(New PropertyGroupDescription("GroupName"))
                    _LicWindows.SortDescriptions.Add(New SortDescription("SortOrderMenu", ListSortDirection.Ascending))
                End If

            End If

            Return _LicWindows
        End Get

    End Property

    Public Property SelLicWindow() As LicWindow
        Get
            Return _selLicWindow
        End Get
        Set(ByVal value As LicWindow)

            ' Reference comparison: a different instance with an equal Tag still counts as a
            ' change and rebinds AccessInfos.
            If Not _selLicWindow Is value Then
                _selLicWindow = value
                OnPropertyChanged("SelLicWindow")
            End If

        End Set

    End Property

    Public Property SelAccessInfo() As AccessInfo
        Get
            Return _selAccessInfo
        End Get
        Set(ByVal value As AccessInfo)

            ' Goes through AccessInfo's Equals; storing the field also rewires the WithEvents
            ' handler.
            If Not Object.Equals(_selAccessInfo, value) Then
                _selAccessInfo = value
                OnPropertyChanged("SelAccessInfo")
            End If

        End Set

    End Property

    Public Property AppType As AppType
        Get
            Return _appType
        End Get
        Set(ByVal value As AppType)

            If _appType <> value Then
                _appType = value
                OnPropertyChanged("AppType")
            End If

        End Set

    End Property

    Public Property AdminMode As Boolean
        Get
            Return _adminMode
        End Get
        Set(ByVal value As Boolean)

            If _adminMode <> value Then
                _adminMode = value
                OnPropertyChanged("AdminMode")
            End If

        End Set

    End Property

#End Region 'Eigenschaften

#Region "Events"
    ''' <summary>
    ''' Mirrors one module access change into LicenseModuleAccesses, matched on UI object id, module
    ''' number and app type. No record and a type other than Unknown adds a record; an existing
    ''' record with Unknown is removed; any other type updates Access. No record with Unknown does
    ''' nothing. Example: a record exists for module 5 and the type becomes Unknown, so it is
    ''' removed and the collection is saved.
    ''' </summary>
    Private Sub _selAccessInfo_AccessTypeChanged(moduleAccess As ModuleAccess) Handles _selAccessInfo.AccessTypeChanged
        ' FirstOrDefault means only the first of several records sharing this key is touched.
        Dim licModAccess = LicenseModuleAccesses.Where(Function(itm) itm.UiIdentification = moduleAccess.UIObject.ObjId AndAlso
                                                       itm.ModuleNbr = moduleAccess.SystemModule.ModuleNbr AndAlso
                                                       itm.AppType = moduleAccess.AccessInfo.AppType).FirstOrDefault()


        'Satz hinzufügen
        If licModAccess Is Nothing Then
            If Not moduleAccess.AccessType = Api.AppSettings.AccessType.Unknown Then
                ' Besides the key fields, the new record copies sort and menu data: MenuName comes
                ' from the UI object's parent window, SortOrderMenu from the access info's parent
                ' window.
                Dim newLicModulAccess As LicenseModuleAccess = LicenseModuleAccesses.AddNew()
                newLicModulAccess.AppType = moduleAccess.AccessInfo.AppType
                newLicModulAccess.ModuleNbr = moduleAccess.SystemModule.ModuleNbr
                newLicModulAccess.UiIdentification = moduleAccess.UIObject.ObjId
                newLicModulAccess.UiObjType = moduleAccess.UIObject.ObjType
                newLicModulAccess.Access = moduleAccess.AccessType
                newLicModulAccess.SortOrder = moduleAccess.UIObject.SortOrder
                newLicModulAccess.MenuName = moduleAccess.UIObject.ParentWindow.MenuName
                newLicModulAccess.SortOrderMenu = moduleAccess.AccessInfo.ParentWindow.SortOrderMenu
                newLicModulAccess.Save()
                Return
            End If

            'Satz updaten
        Else
            'Satz löschen
            If moduleAccess.AccessType = Api.AppSettings.AccessType.Unknown Then
                ' Removal saves the whole collection, while add and update save only the single
                ' record.
                LicenseModuleAccesses.Remove(licModAccess)
                LicenseModuleAccesses.Save()
                Return
            Else
                ' Access is stored as the integer value of the enum.
                licModAccess.Access = CInt(moduleAccess.AccessType)
                licModAccess.Save()
            End If
        End If


    End Sub
    ''' <summary>
    ''' Only the two inactive flags count; other property changes are ignored. Save is called on all
    ''' root modules, not just the sender.
    ''' </summary>
    Private Sub SysModule_PropertyChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs)

        If e.PropertyName = "InactiveDisposalApp" OrElse e.PropertyName = "InactiveInvoicingApp" Then
            RaiseEvent ColumnsUpdateEvent()
            RootSysModules.Save()
        End If

    End Sub

#End Region

#Region "Methoden"

    ''' <summary>
    ''' Rebuilds the access manager and window view, then restores the selection by matching Tag,
    ''' because the old LicWindow instances belong to the discarded manager.
    ''' </summary>
    Private Sub ReloadSettings()
        UIServices.SetBusyState()

        Dim prevSelLicWindown = SelLicWindow
        _accessInfoManager = New AccessInfoManager(Me.App)
        OnPropertyChanged("AccessInfoManager")

        ' Clearing the field forces the LicWindows getter, read in the selection restore below, to
        ' rebuild from the new manager.
        _LicWindows = Nothing
        OnPropertyChanged("LicWindows")

        If Not prevSelLicWindown Is Nothing Then
            ' The cast relies on the view keeping the List it was built from as SourceCollection.
            ' Find returns Nothing when no window has the same Tag, leaving nothing selected.
            SelLicWindow = CType(LicWindows.SourceCollection, List(Of LicWindow)).Find(Function(itm) itm.Tag = prevSelLicWindown.Tag)
        End If

        OnPropertyChanged("AccessInfos")
        ' Raised unconditionally so the AccessInfos source and filter are reapplied even if the
        ' setter above saw no change.
        OnPropertyChanged("SelLicWindow")


    End Sub

    ''' <summary>
    ''' Called from Close so listeners learn that the dialog has finished.
    ''' </summary>
    Protected Friend Sub OnSettingsChanged()
        RaiseEvent SettingsChanged(Me, EventArgs.Empty)
    End Sub

    Public Event SettingsChanged As EventHandler

    <DisplayName("Export")>
    Public ReadOnly Property ExportSettingsCommand As ICommand
        Get

            If _ExportSettings Is Nothing Then
                ' Created once and cached; the can-execute function always returns True.
                _ExportSettings = New UMRelayCommand(Me.GetType.Name,
                                                            New Action(Sub() ExportSettings()),
                                                            Function() True,
                                                            "ExportSettingsCommand")
            End If

            Return _ExportSettings
        End Get
    End Property

    Private _ExportSettings As ICommand

    Private Sub ExportSettings()

        '  Configure open file dialog box
        Dim dlg As New Microsoft.Win32.SaveFileDialog()
        dlg.FileName = "BackUp"
        dlg.DefaultExt = ".xml"
        dlg.Title = "Export Settings To"
        dlg.InitialDirectory = "C:\"
        dlg.Filter = "XML Files|*.xml"
        dlg.RestoreDirectory = True

        ' ShowDialog returns a nullable Boolean; Cancel or Nothing both abort.
        If Not dlg.ShowDialog = True Then Exit Sub

        Dim fileName As String = dlg.FileName

        UIServices.SetBusyState()

        Dim settings As New System.Xml.XmlWriterSettings()
        settings.Indent = True
        settings.IndentChars = ("  ")
        settings.OmitXmlDeclaration = False
        settings.NewLineHandling = System.Xml.NewLineHandling.None
        settings.Encoding = System.Text.Encoding.UTF8

        ' Collects every root module and every license module access into serializable wrappers
        ' before anything is written.
        Dim licModAccessSett As New LicModAccessSettings

        For Each sysModul In RootSysModules
            licModAccessSett.SysModules.Add(New SysModuleSerializable(sysModul))
        Next

        For Each licenseModuleAccess In LicensingManager.LicenseModuleAccesses
            licModAccessSett.LicModAccesses.Add(New LicModAccessSerializable(licenseModuleAccess))
        Next

        'Export
        Try
            Using writer As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(filename, settings)
                ' The extra types tell the serializer the element types of both lists;
                ' ImportSettings uses the same set so the file reads back.
                Dim ser As New XmlSerializer(GetType(LicModAccessSettings), New Type() {GetType(SysModuleSerializable), GetType(LicModAccessSerializable)})
                ser.Serialize(writer, licModAccessSett)
            End Using
        Catch ex As Exception
            ' On failure the success message is skipped.
            MessageBox.Show(ex.Message, "Export", MessageBoxButton.OK, MessageBoxImage.Error)
            Return
        End Try

        Dim logMsg As String = "Export beendet nach:["

        MessageBox.Show(String.Format(LicensingStrings.ExportCompleted, dlg.FileName), LicensingStrings.ExportCompletedTitle, MessageBoxButton.OK, MessageBoxImage.Information)


    End Sub

    <DisplayName("Import")>
    Public ReadOnly Property ImportSettingsCommand As ICommand
        Get

            If _ImportSettings Is Nothing Then
                _ImportSettings = New UMRelayCommand(Me.GetType.Name,
                                                            New Action(Sub() ImportSettings()),
                                                            Function() True,
                                                            "ImportSettingsCommand")
            End If

            Return _ImportSettings
        End Get
    End Property

    Private _ImportSettings As ICommand

    Private Sub ImportSettings()

        '  Configure open file dialog box
        Dim dlg As New Microsoft.Win32.OpenFileDialog()
        dlg.Title = "Import Settings From"
        dlg.InitialDirectory = "C:\"
        dlg.Filter = "XML Files|*.xml"
        dlg.RestoreDirectory = True

        If Not dlg.ShowDialog = True Then Exit Sub

        Dim fileName As String = dlg.FileName

        UIServices.SetBusyState()

        Dim licModAccessSett As LicModAccessSettings

        'Import
        Try
            Using reader As System.Xml.XmlReader = System.Xml.XmlReader.Create(filename)
                Dim ser As New XmlSerializer(GetType(LicModAccessSettings), New Type() {GetType(SysModuleSerializable), GetType(LicModAccessSerializable)})
                licModAccessSett = ser.Deserialize(reader)
            End Using
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Import", MessageBoxButton.OK, MessageBoxImage.Error)
            Return
        End Try

        ' If the file deserializes to Nothing, no data changes, but ReloadSettings and the success
        ' message still run.
        If Not licModAccessSett Is Nothing Then

            For Each sysModulSerializ In licModAccessSett.SysModules
                ' Looked up by module number among the app settings modules; file entries without
                ' a matching module are skipped.
                Dim sysModul = App.AppSettingsManager.SystemModules.Find(sysModulSerializ.ModuleNbr)

                If Not sysModul Is Nothing Then
                    sysModul.InactiveDisposalApp = sysModulSerializ.InactiveDisposalApp
                    sysModul.InactiveInvoicingApp = sysModulSerializ.InactiveInvoicingApp
                    sysModul.Save()
                End If

            Next

            'Zunächst alles löschen!
            For Each licenseModuleAccess As LicenseModuleAccess In LicensingManager.LicenseModuleAccesses.ToArray
                ' Iterates over a ToArray copy so deleting does not disturb the enumeration.
                licenseModuleAccess.Delete()
            Next

            ' The deletions are saved before re-adding, so the old records are gone before new
            ' ones with the same Key are written.
            LicensingManager.LicenseModuleAccesses.Save()

            'Alles neu hinzufügen
            For Each licModAccessSerializ In licModAccessSett.LicModAccesses
                Dim newLicModAccess = LicensingManager.LicenseModuleAccesses.AddNew()
                ' Key is taken from the file, so imported records keep their identifiers.
                newLicModAccess.Key = licModAccessSerializ.Key
                newLicModAccess.UiIdentification = licModAccessSerializ.UiIdentification
                newLicModAccess.UiObjType = licModAccessSerializ.UiObjType
                newLicModAccess.ModuleNbr = licModAccessSerializ.ModuleNbr
                newLicModAccess.AppType = licModAccessSerializ.AppType
                newLicModAccess.Access = licModAccessSerializ.Access
                newLicModAccess.SortOrder = licModAccessSerializ.SortOrder
                newLicModAccess.SortOrderMenu = licModAccessSerializ.SortOrderMenu
                newLicModAccess.MenuName = licModAccessSerializ.MenuName
                newLicModAccess.Save()

            Next

        End If

        ' Needed because the current access manager and window view still hold data from before
        ' the import.
        ReloadSettings()

        MessageBox.Show(String.Format(LicensingStrings.ImportCompleted, dlg.FileName), LicensingStrings.ImportCompletedTitle, MessageBoxButton.OK, MessageBoxImage.Information)

    End Sub

    <DisplayName("SCHLIESSEN")>
    Public ReadOnly Property CloseCommand As ICommand
        Get

            If _Close Is Nothing Then
                ' CanExecute is False without a parameter, so the close button has to pass its
                ' window as the CommandParameter.
                _Close = New UMRelayCommand(Of Object)(Me.GetType.Name,
                                                            New Action(Of Object)(Sub(win As Object) Close(TryCast(win, Window))),
                                                            Function(win As Object) If(win Is Nothing, False, True),
                                                            "CloseCommand")
            End If

            Return _Close
        End Get
    End Property
    Private _Close As ICommand

    ''' <summary>
    ''' SettingsChanged fires even when win is Nothing, for example when the parameter was not a
    ''' Window.
    ''' </summary>
    Private Sub Close(win As Window)

        Me.OnSettingsChanged()

        If Not win Is Nothing Then win.Close()
    End Sub

    ''' <summary>
    ''' Side effects run before PropertyChanged is raised, so bindings see the already updated
    ''' AccessInfos.
    ''' </summary>
    Protected Overridable Sub OnPropertyChanged(ByVal propertyName As String)
        Select Case propertyName
            Case "SelLicWindow"

                If SelLicWindow Is Nothing Then Exit Select
                Me.AccessInfos.Source = SelLicWindow.AccessInfos

                ' Keeps only entries whose AppType equals the current AppType, read when the
                ' filter runs. With AppType disposal, invoicing entries are hidden; the refresh on
                ' an AppType change reapplies it.
                Me.AccessInfos.View.Filter = Function(itm) TryCast(itm, AccessInfo).AppType = Me.AppType
                Me.AccessInfos.View.Refresh()

            Case "AppType"

                ' View stays Nothing until a window has been selected and Source assigned.
                If Not Me.AccessInfos.View Is Nothing Then
                    Me.AccessInfos.View.Refresh()
                End If

                RaiseEvent ColumnsUpdateEvent()

        End Select
        ' Raised for every property name, including those handled above.
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

    Public Event PropertyChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

#End Region

End Class
