' Code-behind that puts keyboard focus on EmployeeKey_isc each time the control gets a new data
' context.
Imports System.Windows
Imports System.Windows.Controls
Imports Api.CarsPool
Imports Ixtelix.Data
Imports Ixtelix.Windows.Controls
Imports UI.Common

Partial Public Class DriverControl
    Public Sub New()
        InitializeComponent()
    End Sub
    
    Private Sub DriverControl_DataContextChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles Me.DataContextChanged
        EmployeeKey_isc.Focus()
    End Sub

End Class
