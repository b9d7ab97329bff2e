' Code-behind for a MainControl over drivers: a current Driver's Key is written to the report
' server variable ActDriver, and each data refresh calls CurrentDriverChanged on a
' DriversViewModel DataContext.
Imports Ixtelix.ReportServer.Api
Imports Ixtelix.Windows.Controls
Imports Ixtelix.Data
Imports Ixtelix.Windows.Tools
Imports Api.CarsPool
Imports System.Windows
Imports System.Windows.Controls

Partial Public Class DriversMainControl
    Inherits MainControl
    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub DriversMainControl_CurrentChanged(sender As Object, e As RoutedEventArgs) Handles Me.CurrentChanged
        Dim current As Driver = TryCast(Me.Current, Driver)

        ' With no Driver current, the update is skipped and the variable keeps its last value.
        If current IsNot Nothing Then
            current.Manager.Application.ReportServer.Variables.Update(RptVariables.ActDriver, current.Key)
        End If
    End Sub

    Private Sub DriversMainControl_AfterRefreshData(sender As Object, e As RoutedEventArgs) Handles Me.AfterRefreshData
        Dim vm As DriversViewModel = TryCast(Me.DataContext, DriversViewModel)
        If vm IsNot Nothing Then
            vm.CurrentDriverChanged()
        End If
    End Sub
End Class
