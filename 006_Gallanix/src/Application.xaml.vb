' Starts the WPF application and walks it through a fixed chain of gates before any window
' appears. The constructor forces the de-CH culture and the report style template. Startup then
' resolves a database connection from the registry or from the user, retrying until it works. It
' checks the license and the database tables, runs any pending data migration, imports reports and
' settings, and fills the user-management collections. Finally it either shows MainWindow or hands
' control to CheckArguments, which opens a single-purpose window. Each failing gate calls
' Shutdown(1) and returns, so later steps never run without a connection or license.
Imports Api
Imports Api.Base
Imports Api.CashDesk
Imports Api.Security
Imports Ixtelix.ReportServer.Api
Imports Ixtelix.Windows.Tools
Imports Ixtelix.UserManagement.Api
Imports UI.CashDesk
Imports Api.StationaryWeighing
Imports Gallanix.Dal
Imports UI.Common
Imports Ixtelix.Data.Core
Imports System.Windows

Partial Public Class Application
    Inherits System.Windows.Application

#Region "Properties"

    ''' <summary>
    ''' Assigned in Startup from MainApp.Instance.Application only after the connection succeeds;
    ''' PCDeviceCommandLine reads it, which works because CheckArguments is called after the
    ''' assignment.
    ''' </summary>
    Private Property AppMain As Api.Application

#End Region '"Properties"

#Region "Constructor"

    ''' <summary>
    ''' Runs before the Startup event, so the LanguageProperty override in Application_Startup reads
    ''' de-CH as CurrentCulture.IetfLanguageTag.
    ''' </summary>
    Public Sub New()
        ' HACK Europäisches Datumformat etc. erzwingen, da sonst Fehlermeldung 
        ' unter POS mit dem Aufruf Navision "Kassenbuch...". 
        System.Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-CH")
        System.Threading.Thread.CurrentThread.CurrentUICulture = New Globalization.CultureInfo("de-CH")

        ' #74 RälsReport: StyleTemplate nicht in Registry speichern, damit je App. eigener gewählt wird
        ReportServerManager.DoNotStoreInRegistry = True

        ReportServerManager.StyleTemplateNr = TemplateName.DinaGallanixTemplate
    End Sub

#End Region '"Constructor"

#Region "Methods"

    ''' <summary>
    ''' e.Handled is left unchanged, so after the message WPF continues its normal processing of the
    ''' unhandled exception.
    ''' </summary>
    Private Sub Application_DispatcherUnhandledException(sender As Object,
                                                         e As System.Windows.Threading.DispatcherUnhandledExceptionEventArgs) _
                                                            Handles Me.DispatcherUnhandledException
        If e.Exception IsNot Nothing Then
            MessageBox.Show(e.Exception.Message & vbNewLine & "StackTrace:" & vbNewLine & e.Exception.StackTrace,
                            GlobalStrings.MsgTitleError, MessageBoxButton.OK, MessageBoxImage.Hand)
        End If
    End Sub

    Private Sub Application_Startup(sender As System.Object, e As System.Windows.StartupEventArgs)
        ' Splash Screen anzeigen
        Dim addFadeOutAnimation = False
        Dim spl As New SplashScreen("Resources/SplashScreenImage.png")
        ' Passing False means the splash does not close itself; it stays up through all the checks
        ' until the explicit Close at the end of Startup.
        spl.Show(addFadeOutAnimation)

        ' Xaml und Framework Elements auf den IETF language tag setzen
        FrameworkElement.LanguageProperty.OverrideMetadata(GetType(FrameworkElement),
                                                           New FrameworkPropertyMetadata(Markup.XmlLanguage.GetLanguage( _
                                                           Globalization.CultureInfo.CurrentCulture.IetfLanguageTag)))

        ' Verbindungseinstellungen suchen
        Dim prov As ProviderName = GallanixProvider
        ' A null, empty or whitespace-only value sends the user to the connection dialog instead
        ' of trying a connection.
        Dim connStr As String = Global.Gallanix.Dal.ConnStrExtensions.GetConnStrFromRegistry()

        If String.IsNullOrWhiteSpace(connStr) Then
            If Not UIHelper.TryGetDataConnectionStringFromUser(prov, connStr) Then
                ' Exit code 1 marks an aborted start, unlike the plain Shutdown() used by the
                ' command-line branches.
                Shutdown(1)
                Return
            Else
                ' Persisting provider and string here lets the next start skip the dialog.
                Global.Gallanix.Dal.ConnStrExtensions.SetProviderToRegistry(prov)
                Global.Gallanix.Dal.ConnStrExtensions.SetConnStrToRegistry(connStr)
            End If
        End If

        Dim connOk As Boolean

        ' Always tries at least once, including with a registry string; the only ways out are a
        ' successful SetConnection or the user cancelling the dialog.
        Do
            connOk = MainApp.Instance.SetConnection(prov, connStr)
            If Not connOk Then
                MessageBox.Show(AppStrings.MsgConnectionError, AppStrings.MsgTitleConnectionError,
                                MessageBoxButton.OK, MessageBoxImage.Warning, MessageBoxResult.OK)
                If Not UIHelper.TryGetDataConnectionStringFromUser(prov, connStr) Then
                    Shutdown(1)
                    Return
                Else
                    Global.Gallanix.Dal.ConnStrExtensions.SetProviderToRegistry(prov)
                    Global.Gallanix.Dal.ConnStrExtensions.SetConnStrToRegistry(connStr)
                End If
            End If
        Loop While Not connOk

        ' Erzeugen MainWindow
        MainWindow = New MainWindow

        ' Controls
        AppMain = MainApp.Instance.Application
        AppMain.SetWinService(WinService.Instance)

        ' Checked after SetWinService and before any database work, so an unlicensed start never
        ' reaches migration or imports.
        If Not AppMain.LicensingManager.CheckLicense() Then
            ' Falls Lizenzdatei problematisch, zeige Meldung und schließe app.
            MessageBox.Show("Lizenzdatei ist nicht vorhanden. Die App wird geschlossen.", "Error",
                            MessageBoxButton.OK, MessageBoxImage.Warning, MessageBoxResult.OK)
            Shutdown(1)
            Return
        End If

        ' Prüfen ob Spalten der Tabellen I_Filters und S_ReportstyleSettings vorhanden sind, sonst Anwendung beenden
        If Not MainApp.CheckDBBrowserFiltersTable(prov, connStr) Then
            ' Stops when CheckDBBrowserFiltersTable returns False; no message is shown in this
            ' method.
            Shutdown(1)
            Return
        End If

        ' The progress window is shown, then StartDataMigration runs synchronously; an exception
        ' only produces a warning and startup continues, and Finally closes the window either way.
        If DataMigration.IsDataMigrationActive() Then
            Dim migrationWindow As New DataMigrationInProgressWindow()
            Try
                migrationWindow.Show()
                DataMigration.StartDataMigration(AppMain)
            Catch ex As Exception
                MessageBox.Show(String.Format(AppStrings.MsgTextDataMigrationError, ex.Message),
                                AppStrings.MsgTitleDataMigration, MessageBoxButton.OK, MessageBoxImage.Warning)
            Finally
                If migrationWindow IsNot Nothing Then
                    migrationWindow.Close()
                End If
            End Try
        End If

        'Klassenbasierte Reports anmelden
        AppMain.ReportServer.StartAutoImport(AppMain.CommonAppDataDir, "StdRepGallanix", False)
        ' Reports and system parameters are both imported from CommonAppDataDir, with the same
        ' third argument False.
        AppMain.AppSettingsManager.StartAutoImport(AppMain.CommonAppDataDir, "StdSysParam", False)



        ' Diverse Strings übersrteuern
        AppMain.SetDefaultStringSettings()

        'Anstelle statischer Daten, die auf LM prop. Daten beruhen die Werte aus der Datenbank auslesen
        'damit bei Sprachwechsel die Daten in der aktiven Sprache angezeigt werden.
        MainApp.Instance.FillInfoEmployees()

        'Usermanagement!
        MainApp.Instance.UMManager.FillSysModuleCollection(AppMain.AppSettingsManager.RootSystemModules)
        MainApp.Instance.UMManager.FillCompaniesCollection(AppMain.BaseDataManager.Companies)
        ' Depends on FillInfoEmployees having run just above, so the employee list reflects the
        ' current language.
        MainApp.Instance.UMManager.FillEmployeesCollection(MainApp.Instance.InfoEmployees)

        ' The ?. operators are redundant inside this guard; the license's modules and APPCode are
        ' copied only when a license was read.
        If AppMain.LicensingManager.LicReaderManager.License IsNot Nothing Then
            MainApp.Instance.UMManager.FillValidModules(AppMain.LicensingManager.LicReaderManager?.ValidModules)
            MainApp.Instance.UMManager.LicenseAppCode = CInt(AppMain.LicensingManager.LicReaderManager.License?.APPCode)
        End If

        MainApp.Instance.UMManager.UserMngmtLogDir = LogDir

        ' CheckArguments returns False only for an empty argument list, so the logon entry and
        ' MainWindow.Show happen only on a plain start; with arguments, the MainWindow built
        ' earlier is never shown.
        If Not CheckArguments(e.Args) Then
            ' If License were Nothing, License?.APPCode would yield Nothing and CInt would turn it
            ' into 0.
            MainApp.Instance.UMManager.CreateLCProofEntry(EntryType.AppLogon, True,
                                                          MainApp.Instance.UMManager.LoggedUser?.Login,
                                                          CInt(AppMain.LicensingManager.LicReaderManager.License?.APPCode),
                                                          "")

            MainWindow.DataContext = MainApp.Instance
            MainWindow.Show()
        End If

        ' A zero TimeSpan closes the splash at once, without a fade.
        spl.Close(TimeSpan.FromSeconds(0))
    End Sub

    ''' <summary>
    ''' Returns True for every non-empty argument list, even unknown options or -Help, which shut
    ''' the app down themselves.
    ''' </summary>
    Private Function CheckArguments(args() As String) As Boolean
        Const def = True
        If args.Length = 0 Then Return False

        ' Order matters: "-FloorScaleOnly -Cash" and "-FloorScaleOnly -Invoice" must be tested
        ' before plain -FloorScaleOnly; e.g. {"-FloorScaleOnly","-Invoice"} fails the Cash test,
        ' matches the Invoice test and never reaches the All branch.
        If args.Contains("-CashDeskOnly", StringComparer.InvariantCultureIgnoreCase) OrElse
            args.Contains("-cd", StringComparer.CurrentCultureIgnoreCase) Then

            CashDeskOnlyCommandLine()

        ElseIf (args.Contains("-FloorScaleOnly", StringComparer.CurrentCultureIgnoreCase) AndAlso
                args.Contains("-Cash", StringComparer.CurrentCultureIgnoreCase)) OrElse
                args.Contains("-fc", StringComparer.CurrentCultureIgnoreCase) Then

            FloorScaleOnlyCommandLine(PaymentMethod.Cash)

        ElseIf (args.Contains("-FloorScaleOnly", StringComparer.CurrentCultureIgnoreCase) AndAlso
                args.Contains("-Invoice", StringComparer.CurrentCultureIgnoreCase)) OrElse
                args.Contains("-fi", StringComparer.CurrentCultureIgnoreCase) Then

            FloorScaleOnlyCommandLine(PaymentMethod.Invoice)

        ElseIf args.Contains("-FloorScaleOnly", StringComparer.CurrentCultureIgnoreCase) Then

            FloorScaleOnlyCommandLine(PaymentMethod.All)

        ElseIf args.Contains("-PCDevice", StringComparer.CurrentCultureIgnoreCase) Then

            PCDeviceCommandLine()
            ' Only a dialog was shown and no window was opened, so the app is closed explicitly
            ' once it returns.
            Shutdown()

        ElseIf args.Contains("-Help", StringComparer.CurrentCultureIgnoreCase) OrElse
            args.Contains("-?", StringComparer.CurrentCultureIgnoreCase) OrElse
            args.Contains("-h", StringComparer.CurrentCultureIgnoreCase) Then
            HelpCommandLine()
            Shutdown()

        Else
            MessageBox.Show("Command line not found. See ""-Help"" to find out more about command options.",
                            "Error", MessageBoxButton.OK, MessageBoxImage.Error)
            Shutdown()
        End If

        Return def
    End Function

    ''' <summary>
    ''' Replaces the unshown MainWindow so the application lives on the cash desk window alone, with
    ''' its option tab hidden.
    ''' </summary>
    Private Sub CashDeskOnlyCommandLine()
        Dim cashWindow As New CashDeskWindow
        cashWindow.DataContext = New CashDeskViewModel(MainApp.Instance.Application, False) With {.HideOptionTab = True}
        MainWindow = cashWindow
        MainWindow.Show()
    End Sub

    Private Sub FloorScaleOnlyCommandLine(paymentType As PaymentMethod)
        Dim floorScaleWindow As New FloorScaleWindow
        ' Same pattern as the cash desk, passing the chosen payment method to the view model.
        floorScaleWindow.DataContext = New FloorScaleViewModel(MainApp.Instance.Application, True, paymentType)
        MainWindow = floorScaleWindow
        MainWindow.Show()
    End Sub

    Private Sub PCDeviceCommandLine()
        ' Nothing here means no device is assigned to this PC, which only changes the question
        ' text.
        Dim cashDevice As CashDevice = AppMain.CashDeskManager.CashDevices.FindOnCurrentPC()
        Dim msg As String

        If cashDevice Is Nothing Then
            msg = "There is no cash device used on this PC. Would you like to select one?"
        Else
            msg = $"Cash device ""{cashDevice}"" is used on this PC. Would you like to change it?"
        End If

        Dim result As MessageBoxResult = MessageBox.Show(msg, "Kasse mit Waage", MessageBoxButton.YesNo, MessageBoxImage.Information)

        If result = MessageBoxResult.Yes Then
            ' Guid.Empty means nothing was chosen, so the current assignment stays unchanged.
            Dim deviceID As Guid = CashDeviceHelper.SelectCashDevice(MainApp.Instance.Application)
            If deviceID = Guid.Empty Then Return

            Dim device = AppMain.CashDeskManager.CashDevices.Find(deviceID)
            If device Is Nothing Then Return

            ' Gets both the newly selected device and the previous one, which may be Nothing; the
            ' success message appears only when it returns True.
            If CashDeviceHelper.UpdateCashDevicePcName(device, cashDevice) Then
                MessageBox.Show("Cash device successfully changed!", "Kasse mit Waage", MessageBoxButton.OK, MessageBoxImage.Information)
            End If
        End If
    End Sub

    Private Sub HelpCommandLine()
        MessageBox.Show(AppStrings.CommandLineHelp, "Help",
                        MessageBoxButton.OK, MessageBoxImage.Information)
    End Sub

#End Region '"Methods"
End Class
