' Window code for the car pool base data lists, bound to a CarsPoolManager from its DataContext.
' It restores its saved size and position when initialised and stores them when closing. On Loaded
' it passes five list descriptions to cdcCarsPool.
Imports System.ComponentModel
Imports System.Windows
Imports Ixtelix.UserManagement.UI
Imports Ixtelix.Windows.Tools
Imports Ixtelix.Windows.Controls
Imports ApplicationErrorLogView.Api
Imports Api.base
Imports UI.Common
Imports Ixtelix.Data
Imports Api.CarsPool

#Region " Fenster Car's Pool Basisdaten "

Partial Public Class CarsPoolBaseDataWindow
    InHerits UMWindowRights

    Private ReadOnly Property Manager As CarsPoolManager
        Get
            ' This is Nothing when the DataContext is not a CarsPoolManager, and Loaded then
            ' returns early.
            Return TryCast(DataContext, CarsPoolManager)
        End Get
    End Property
    '-------------------------------------------------------
    Private Sub CarsPoolBaseDataWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        WinStateSaver.Current.SetWindowSizeAndPosition(Me)
    End Sub
    '-------------------------------------------------------
    Private Sub CarsPoolBaseDataWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        WinStateSaver.Current.GetWindowSizeAndPosition(Me)
        ' The Tag follows the same pipe-separated layout as the other base data windows: a fixed
        ' number, the menu group caption and the menu item caption.
        Me.Tag = $"30|{MenuStrings.MenuGrpBasisData}|{MenuStrings.MenuItmCarPool}"
    End Sub
    '-------------------------------------------------------
    Private Sub CarsPoolBaseDataWindow_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If Manager Is Nothing Then
            Exit Sub
        End If
        ' CarTypes and DriverQualis use a details control together with the name of one of its
        ' fields. The other three lists get an editable flag from CheckGridEditable for their
        ' type.
        Dim itmSrc As New List(Of ItemsSourceInfo) From {
                New ItemsSourceInfo(Manager.CarTypes, GetType(CPcarTypesDetailsControl), NameOf(CPcarTypesDetailsControl.txbCarType)),
                New ItemsSourceInfo(Manager.CarStatuses, Manager.Application.CheckGridEditable(GetType(CarStatuses))),
                New ItemsSourceInfo(Manager.DriverQualis, GetType(CPdriverQualisDetailsControl), NameOf(CPdriverQualisDetailsControl.txbQualiDesc)),
                New ItemsSourceInfo(Manager.DriverGroups, Manager.Application.CheckGridEditable(GetType(DriverGroups))),
                New ItemsSourceInfo(Manager.DriverStats, Manager.Application.CheckGridEditable(GetType(DriverStats)))
        }
        cdcCarsPool.ItemsCollection = itmSrc
    End Sub

End Class

#End Region
