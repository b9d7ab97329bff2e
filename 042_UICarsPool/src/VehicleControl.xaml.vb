#Region " Imports "

Imports System.Windows
Imports Api.CarsPool
Imports Ixtelix.Windows.Controls

#End Region

''' <summary>
''' UserControl para la gestión de vehículos (CarsPool)
''' </summary>
Partial Public Class VehicleControl

#Region " Methods "

	''' <summary>
	''' Obtiene el foco en el campo carName_tb tras cada cambio del DataContext
	''' </summary>
	''' <param name="sender">Origen del evento</param>
	''' <param name="e">Datos del evento</param>
	Private Sub VehicleControl_DataContextChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles Me.DataContextChanged
		' Runs on every DataContext change, so each grid selection in VehicleWithGridControl moves
		' keyboard focus to the name box.
		carName_tb.Focus()
	End Sub

#End Region

End Class
