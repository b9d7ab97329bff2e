' Gives the disposition base-data window its list of lookup collections, drawn from a
' DispositionManager in DataContext and handed to cdc on Loaded. Size and position are restored on
' Initialized and stored on Closing through WinStateSaver. Entries come in two forms. One is a
' collection with the CheckGridEditable result for its type. The other is a collection with a
' details-control type and the name of one member of that control.
Imports System.ComponentModel
Imports System.Windows
Imports Api.Disposition
Imports Ixtelix.Windows.Controls
Imports Api.Base
Imports Ixtelix.Windows.Tools
Imports UI.Common

Public Class DispositionBaseDataWindow
    Inherits Ixtelix.UserManagement.UI.UMWindowRights

#Region "Properties"
    Private ReadOnly Property Manager As DispositionManager
        Get
            Return TryCast(DataContext, DispositionManager)
        End Get
    End Property

#End Region

#Region "Window Closing, Initialized and Loaded"
    Private Sub InvoiceBaseDataWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        WinStateSaver.Current.SetWindowSizeAndPosition(Me)
    End Sub

    Private Sub InvoiceBaseDataWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        ' Only restores size and position; unlike the other base-data windows, no Tag is assigned
        ' here.
        WinStateSaver.Current.GetWindowSizeAndPosition(Me)
    End Sub

    Private Sub InvoiceBaseDataWindow_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If Manager Is Nothing Then Exit Sub

        Dim itemsSourceInfoList As New List(Of ItemsSourceInfo)
        ' NameOf turns DispoOrderTypeDetailsControl.txbText into the plain string "txbText" at
        ' compile time, so renaming that member makes the compiler flag this line.
        itemsSourceInfoList.Add(New ItemsSourceInfo(Manager.DispoOrderTypes,
                                                    GetType(DispoOrderTypeDetailsControl),
                                                    NameOf(DispoOrderTypeDetailsControl.txbText)))
        ' DispoGroups is the only entry here that uses CheckGridEditable instead of a details
        ' control.
        itemsSourceInfoList.Add(New ItemsSourceInfo(Manager.DispoGroups,
                                                    Manager.Application.CheckGridEditable(GetType(DispoGroups))))
        itemsSourceInfoList.Add(New ItemsSourceInfo(Manager.DispoShortObjects,
                                                    GetType(DispoShortObjectDetailsControl),
                                                    NameOf(DispoShortObjectDetailsControl.txbText)))
        itemsSourceInfoList.Add(New ItemsSourceInfo(Manager.DispoShortParts,
                                                    GetType(DispoShortPartDetailsControl),
                                                    NameOf(DispoShortPartDetailsControl.txbText)))
        ' For priorities the member named is txbPriorityNumber, not the txbText member used by the
        ' order-type, short-object and short-part entries.
        itemsSourceInfoList.Add(New ItemsSourceInfo(Manager.DispoPrios,
                                                    GetType(DispoPrioDetailsControl),
                                                    NameOf(DispoPrioDetailsControl.txbPriorityNumber)))

        cdc.ItemsCollection = itemsSourceInfoList
    End Sub
#End Region

End Class
