' Hosts the price list editor: it exposes the current item as a PriceList and the inner detail
' grid, moves focus to the list name when the current item changes, and after a data refresh calls
' AfterDataRefresh on the PriceListViewModel when that is the DataContext.
Imports Api.Pricing
Imports Ixtelix.Windows.Controls
Imports System.Windows
Imports System.Windows.Controls

Public Class PriceMainControl

    Public ReadOnly Property PriceList As PriceList
        Get
            Return TryCast(Current, PriceList)
        End Get
    End Property

    Public ReadOnly Property DgPriceListDets As DataGrid
        Get
            Return with_grid_control.DgPriceListDets
        End Get
    End Property

    Private Sub PriceMainControl_CurrentChanged(sender As Object, e As RoutedEventArgs) Handles Me.CurrentChanged
        If System.ComponentModel.DesignerProperties.GetIsInDesignMode(Me) Then Return
        input_c.txtListName.Focus()
    End Sub

    Private Sub PriceMainControl_AfterRefreshData(sender As Object, e As RoutedEventArgs) Handles Me.AfterRefreshData
        Dim psvm As PriceListViewModel = TryCast(DataContext, PriceListViewModel)
        If psvm Is Nothing = False Then
            psvm.AfterDataRefresh()
        End If
    End Sub
End Class
