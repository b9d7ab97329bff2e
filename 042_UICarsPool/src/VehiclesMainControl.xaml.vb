#Region " Imports "

Imports System.Windows
Imports Api.CarsPool

#End Region

''' <summary>
''' Control principal utilizado para trabajar con la entidad 
''' vehículos(Api.CarsPool.Vehicles)
''' </summary>
Partial Public Class VehiclesMainControl

#Region " Methods "

	''' <summary>
	''' Actualiza la variable de sesión con la clave del vehículo actual
	''' </summary>
	''' <param name="sender">Origen del evento</param>
	''' <param name="e">Datos del evento</param>
	Private Sub VehiclesMainControl_CurrentChanged(sender As Object, e As RoutedEventArgs) Handles Me.CurrentChanged
		' DirectCast throws if Current holds any non-Vehicle object; Nothing passes through.
		Dim vehicle As Api.CarsPool.Vehicle = DirectCast(Me.Current, Api.CarsPool.Vehicle)
		' With no current vehicle, the report variable keeps the last key stored.
		If vehicle Is Nothing Then Exit Sub
		vehicle.Manager.Application.ReportServer.Variables.Update(Ixtelix.ReportServer.Api.RptVariables.ActCar, vehicle.Key)
	End Sub

#End Region

End Class
