' Code-behind for an address editing control that reacts to record changes, tab switches, toolbar
' saves and data refreshes. When the current address or the tab changes, updateBrowserBasedOnIndex
' sets which collection feeds the browser and whether the view is read-only. It can also refuse a
' move to tab 3 if pending address changes fail to save. Save and Apply clicks also save customer
' notes and tour assignments, stopping at the first failure. lastSelTabIndex holds the last tab
' the control accepted.
Imports System.Windows
Imports System.Windows.Controls
Imports Api.ContainersCleaning
Imports Api.CrmDms
Imports Ixtelix.Data
Imports Ixtelix.Data.Windows.Tools
Imports Ixtelix.ReportServer.Api
Imports Ixtelix.Windows.Controls
Imports Ixtelix.Windows.Controls.Core
Imports Ixtelix.Windows.Tools

Partial Public Class AddressMainControl
    Inherits MainControl

    Private _appSettingsManager As Api.AppSettings.AppSettingsManager

    ''' <summary>
    ''' Last tab index accepted by updateBrowserBasedOnIndex, starting at 0; restored when a move to
    ''' tab 3 is rejected.
    ''' </summary>
    Private lastSelTabIndex As Integer

    Public Sub New()
        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()
    End Sub

    Public ReadOnly Property AddressViewModel As AddressViewModel
        Get
            ' Nothing when DataContext is not an AddressViewModel, so handlers check it before
            ' use.
            Return TryCast(DataContext, AddressViewModel)
        End Get
    End Property

    Private Sub AddressMainControl_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ValidationIsFaildCanNotSave = True
    End Sub

    Private Sub AddressControl_CurrentChanged(sender As Object, e As RoutedEventArgs) Handles Me.CurrentChanged
        Me.AdrDet.txtName1.Focus()
        ' Keeps the report variable ActAdr set to the selected address key, then re-applies the
        ' tab-dependent browser state.
        If AddressViewModel IsNot Nothing AndAlso AddressViewModel.CurrentAddress IsNot Nothing Then
            AddressViewModel.AddressManager.Application.ReportServer.Variables.Update(RptVariables.ActAdr, AddressViewModel.CurrentAddress.Key)
            updateBrowserBasedOnIndex()
        End If

    End Sub

    Private Sub AdrDet_Loaded(sender As Object, e As RoutedEventArgs) Handles AdrDet.Loaded
        AdrDet.txtName1.Focus()
    End Sub

    Private Sub bcWasteData_Loaded(sender As Object, e As RoutedEventArgs) Handles bcWasteData.Loaded
        bcWasteData.SearchPanel.Visibility = Visibility.Collapsed
    End Sub

    Private Sub tcAddress_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles tcAddress.SelectionChanged
        ' SelectionChanged also bubbles up from lists or combo boxes inside the tabs; only the tab
        ' control's own change reruns the tab logic.
        If TypeOf e.OriginalSource Is TabControl Then
            updateBrowserBasedOnIndex()
        End If
    End Sub

    Private Sub AddressMainControl_ButtonClick(sender As Object, e As ButtonClickRoutedEventArgs) Handles Me.ButtonClick
        If e.Button = ButtonType.Save OrElse e.Button = ButtonType.Apply Then
            ' Each save runs only if nothing before it cancelled, so a failed notes save skips the
            ' tours save and leaves e.Cancel True.
            If e.Cancel = False AndAlso AddressViewModel.CrmDmsViewModel.CustomerNotes IsNot Nothing Then

                e.Cancel = Not DataUIHelper.TrySave(AddressViewModel.CrmDmsViewModel.CustomerNotes, UIHelper.GetWindowTitle(Me), False, False, False)
            End If
            If e.Cancel = False AndAlso AddressViewModel.AddressToursViewModel.ToursAdrs IsNot Nothing Then

                e.Cancel = Not DataUIHelper.TrySave(AddressViewModel.AddressToursViewModel.ToursAdrs, UIHelper.GetWindowTitle(Me), False, False, False)
            End If
        End If
    End Sub

    Private Sub updateBrowserBasedOnIndex()
        If AddressViewModel Is Nothing Then Return

        ' Entering tab 3 requires the addresses to save first; on failure the previous tab is
        ' selected again, which raises SelectionChanged once more.
        If tcAddress.SelectedIndex = 3 AndAlso AddressViewModel.AddressManager.Addresses IsNot Nothing AndAlso Not DataUIHelper.TrySave(AddressViewModel.AddressManager.Addresses, AddressStrings.AddressWindowTitle, False, False, False) Then
            tcAddress.SelectedIndex = lastSelTabIndex
        Else
            If tcAddress.SelectedIndex = 2 Then
                If AddressViewModel.AddressManager Is Nothing Then Return

                BrowserItemsSource = AddressViewModel.AddressManager.Contacts
                CurrentPath = "Adr"
            Else
                BrowserItemsSource = Nothing
                CurrentPath = ""
            End If

            'Damit die einzelnen -viewonly-Properties nicht immer gesetzt werden müssen,
            'ausgelöst in einzelnen Columns
            If tcAddress.SelectedIndex = 0 OrElse tcAddress.SelectedIndex = 1 Then
                IsViewOnly = False
            Else
                IsViewOnly = True
            End If
            ' Recorded only for accepted tabs, so a rejected move to tab 3 keeps the earlier value
            ' to return to.
            lastSelTabIndex = tcAddress.SelectedIndex
        End If
    End Sub

    Private Sub AddressMainControl_AfterRefreshData(sender As Object, e As RoutedEventArgs) Handles MyBase.AfterRefreshData
        If AddressViewModel IsNot Nothing Then
            ' After a refresh, the view model re-runs its current-address handling against the
            ' reloaded data.
            AddressViewModel.CurrentAddressChanged()
        End If
    End Sub

End Class
