#Region " Imports "

Imports System.Windows
Imports System.Windows.Controls
Imports Ixtelix.Windows.Controls
Imports Ixtelix.Data

#End Region

''' <summary>
''' Control de formulario de vehículos con un grid
''' </summary>
Public Class VehicleWithGridControl

#Region "Methods"

	''' <summary>
	''' Establece la propiedad ItemsSource del grid según el DataContext
	''' </summary>
	''' <param name="sender">Origen del evento</param>
	''' <param name="e">Datos del evento</param>
	Private Sub VehicleWithGridControl_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
		' This runs only on Loaded, so a DataContext replaced later does not refresh the grid
		' source.
		If TypeOf Me.DataContext Is Api.CarsPool.Vehicle Then
			' A single vehicle makes the grid list its manager's whole collection.
			dg_vehicles.ItemsSource = DirectCast(Me.DataContext, Api.CarsPool.Vehicle).Manager.Vehicles
		ElseIf TypeOf Me.DataContext Is Api.CarsPool.Vehicles Then
			dg_vehicles.ItemsSource = DirectCast(Me.DataContext, Api.CarsPool.Vehicles)
		Else
			' Any other non-null context only shows a debug message and leaves the grid's source
			' unchanged.
			If Me.DataContext IsNot Nothing Then MessageBox.Show(CarsPoolStrings.MsgTextDataContextOfWithGridIs & Me.DataContext.ToString, CarsPoolStrings.MsgTitleDEBUG)
		End If
	End Sub

	''' <summary>
	''' Establece el DataContext del VehicleControl al seleccioanr un item del grid
	''' </summary>
	''' <param name="sender">Origen del evento</param>
	''' <param name="e">Datos del evento</param>
	Private Sub setDataContext_selectedItem(sender As Object, e As EventArgs) Handles dg_vehicles.SelectionChanged
		' Clearing the selection passes Nothing and empties the detail form.
		VehicleC.DataContext = dg_vehicles.SelectedItem
	End Sub

#End Region

End Class
