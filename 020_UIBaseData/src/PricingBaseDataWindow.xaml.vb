' Builds the pricing base-data window's three lookup collections from a PricingManager in
' DataContext and assigns them to cdc on Loaded. Initialized restores size and position through
' WinStateSaver and builds the menu Tag. Closing saves size and position again.
Imports System.ComponentModel
Imports System.Windows
Imports Api.Pricing
Imports Ixtelix.Windows.Controls
Imports Ixtelix.Windows.Tools
Imports UI.Common

Public Class PricingBaseDataWindow
    Inherits Ixtelix.UserManagement.UI.UMWindowRights

#Region "Get manager"
    Private ReadOnly Property Manager As PricingManager
        Get
            Return TryCast(DataContext, PricingManager)
        End Get
    End Property
#End Region

#Region "Window Closing, Initialized and Loaded"
    Private Sub PricingBaseDataWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        WinStateSaver.Current.SetWindowSizeAndPosition(Me)
    End Sub

    Private Sub PricingBaseDataWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        WinStateSaver.Current.GetWindowSizeAndPosition(Me)
        ' Tag reads "31|" + group caption + "|" + MenuItmPrices.
        Tag = String.Format("31|{0}|{1}", MenuStrings.MenuGrpBasisData, MenuStrings.MenuItmPrices)
    End Sub

    Private Sub PricingBaseDataWindow_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If Manager Is Nothing Then Exit Sub

        Dim itemsSourceInfoList As New List(Of ItemsSourceInfo)
        ' All three entries pass the CheckGridEditable result for their entity type; none names a
        ' details control.
        itemsSourceInfoList.Add(New ItemsSourceInfo(Manager.PriceListTypes,
                                                    Manager.Application.CheckGridEditable(GetType(PriceListTypes))))
        itemsSourceInfoList.Add(New ItemsSourceInfo(Manager.PricingBases,
                                                    Manager.Application.CheckGridEditable(GetType(PricingBases))))
        itemsSourceInfoList.Add(New ItemsSourceInfo(Manager.PriceSources,
                                                    Manager.Application.CheckGridEditable(GetType(PriceSources))))
        ' The list is only assigned when Manager is a PricingManager; otherwise cdc keeps whatever
        ' ItemsCollection it already had.
        cdc.ItemsCollection = itemsSourceInfoList
    End Sub
#End Region

End Class
