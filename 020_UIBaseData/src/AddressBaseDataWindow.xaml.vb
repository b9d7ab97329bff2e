' Window code for editing the address base data lists, bound to an AddressManager taken from its
' DataContext. When the window is initialised it restores its stored size and position and sets
' its Tag. When it closes it stores them again. Once loaded it builds one ItemsSourceInfo per
' address list and hands the whole list to cdc in a single assignment.
Imports System.ComponentModel
Imports System.Windows
Imports Api.Address
Imports Api.CarsPool

Imports Ixtelix.UserManagement.UI
Imports Ixtelix.Windows.Tools
Imports Ixtelix.Windows.Controls
Imports ApplicationErrorLogView.Api
Imports Api.base
Imports UI.Common
Imports Ixtelix.Data

#Region " Fenster Addresse Basisdaten "

Partial Public Class AddressBaseDataWindow
    Inherits UMWindowRights

    Private ReadOnly Property Manager As AddressManager
        Get
            ' TryCast yields Nothing when the DataContext is unset or of another type, and the
            ' Loaded handler checks for that instead of failing.
            Return TryCast(DataContext, AddressManager)
        End Get
    End Property

    '-------------------------------------------------------
    Private Sub AddressBaseDataWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        WinStateSaver.Current.SetWindowSizeAndPosition(Me)
    End Sub
    '-------------------------------------------------------
    Private Sub AddressBaseDataWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        WinStateSaver.Current.GetWindowSizeAndPosition(Me)
        ' The Tag is a pipe-separated string: a fixed number, then the menu group caption and the
        ' menu item caption from MenuStrings.
        Me.Tag = $"23|{MenuStrings.MenuGrpBasisData}|{MenuStrings.MenuItmAddresses}"
    End Sub
    '-------------------------------------------------------
    Private Sub AddressBaseDataWindow_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' Without a manager there are no collections to describe, so nothing is handed to cdc.
        If Manager Is Nothing Then
            Exit Sub
        End If
        ' Each entry pairs a Manager collection with one of two forms. One form takes an editable
        ' flag that CheckGridEditable returns for the list's type. The other takes a details
        ' control type plus the name of one of its fields.
        Dim itmSrc As New List(Of ItemsSourceInfo) From {
                New ItemsSourceInfo(Manager.AddressTypes, Manager.Application.CheckGridEditable(GetType(AddressTypes))),
                New ItemsSourceInfo(Manager.AdrOrigins, GetType(AdrOriginDetailsControl), NameOf(AdrOriginDetailsControl.txtDesc)),
                New ItemsSourceInfo(Manager.AdrCategories, Manager.Application.CheckGridEditable(GetType(AdrCategories))),
                New ItemsSourceInfo(Manager.AdrGroups, Manager.Application.CheckGridEditable(GetType(AdrGroups))),
                New ItemsSourceInfo(Manager.Areas, Manager.Application.CheckGridEditable(GetType(Areas))),
                New ItemsSourceInfo(Manager.MarketingCodes, Manager.Application.CheckGridEditable(GetType(MarketingCodes))),
                New ItemsSourceInfo(Manager.Zips, GetType(AddressZipDetailsControl), NameOf(AddressZipDetailsControl.txtZipCode)),
                New ItemsSourceInfo(Manager.AddressOwners, GetType(AddressOwnerDetailsControl), NameOf(AddressOwnerDetailsControl.txbAdrOwnerDesc1))
            }
        cdc.ItemsCollection = itmSrc

    End Sub

End Class

#End Region
