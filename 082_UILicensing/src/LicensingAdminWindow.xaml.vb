Imports System.ComponentModel
Imports System.Windows
Imports Api.AppSettings
Imports Ixtelix.UserManagement.UI
Imports Ixtelix.Windows.Controls
Imports Ixtelix.Windows.Tools
Imports UI.Common

''' <summary>
''' Window registered for user-rights control through its Tag. Its size and position persist
''' between sessions.
''' </summary>
Public Class LicensingAdminWindow
    Inherits UMWindowRights
    Public Sub New()
        MyBase.New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
    End Sub
    Private ReadOnly Property LicensingViewModel As LicensingViewModel
        Get
            Return TryCast(DataContext, LicensingViewModel)
        End Get
    End Property
    ''' <summary>
    ''' The Tag uses the same "number|group|menu" layout that LicWindow splits on "|". So the
    ''' first part must parse as an integer, and neither menu string may contain "|".
    ''' </summary>
    Private Sub LicensingAdminWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        ' Set Window position and size
        WinStateSaver.Current.GetWindowSizeAndPosition(Me)
        ' Einen eindeutigen Tag für die Benutzerrechte-Steuerung setzen
        Tag = String.Format(
            "{0}|{1}|{2}",
            37,
            MenuStrings.MenuGrpBasisData,
            MenuStrings.MenuItmLicensing)

    End Sub

    Private Sub chkAdminMode_Checked(ByVal sender As Object, ByVal e As RoutedEventArgs)
        ' The value comes from AdminModeHelper, not from the check box.
        If LicensingViewModel IsNot Nothing Then LicensingViewModel.AdminMode = AdminModeHelper.AdminMode
    End Sub

    Private Sub chkAdminMode_UnChecked(ByVal sender As Object, ByVal e As RoutedEventArgs)
        If LicensingViewModel IsNot Nothing Then LicensingViewModel.AdminMode = False
    End Sub

    Private Sub tabControl_SelectionChanged(sender As Object, e As Controls.SelectionChangedEventArgs) Handles tabControl.SelectionChanged
        ctrlLicensingAdminControl.UpdateColumns()
    End Sub

    Private Sub cboAppType_SelectionChanged(sender As Object, e As Controls.SelectionChangedEventArgs) Handles cboAppType.SelectionChanged
        ' Die Reihenfolge der Spalten wird beim Filtern der Items leider gelöscht. 
        ' Darum können wir dort nicht den Filter auf cbo.ItemsSource anwenden.
        ' Hier müssen wir immer die ItemsSource neu setzen
        If LicensingViewModel IsNot Nothing Then
            ' Clearing first forces the grid to rebind even though RootSysModules is the same
            ' collection reference.
            ctrlModuleSettingsControl.DgModules.ItemsSource = Nothing
            ctrlModuleSettingsControl.DgModules.ItemsSource = LicensingViewModel.RootSysModules
        End If
    End Sub

    Private Sub LicensingAdminWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        ' Saved on Closing so the next Initialized restores it.
        WinStateSaver.Current.SetWindowSizeAndPosition(Me)
    End Sub
End Class
