Imports Api.Common
Imports Ixtelix.Data
Imports Ixtelix.SaveChangesExtensions
Imports Api.TechnicalData
Imports System.Windows.Controls
Imports System.Windows.Input
Imports UI.Common.UserDialogExtensions

Partial Public Class ProtocolDGControl
  Inherits UserControl

#Region " Eventhandler Datagrid "


  ''' <summary>
  ''' Doppelklick auf einen Datensatz erzeug eine Detailansicht
  ''' </summary>
  Private Sub DataGridRow_MouseDoubleClick(sender As Object, e As MouseButtonEventArgs)
    ' und dann Detailansicht aufrufen
    Dim vm As ProtocolViewModel = TryCast(Me.DataContext, ProtocolViewModel)
    ' The cell style's EventSetter attaches this handler. If the DataContext is not a
    ' ProtocolViewModel, a double click does nothing.
    If vm IsNot Nothing Then
      vm.ShowDetails()
    End If
  End Sub

#End Region

End Class
