Imports System.Windows.Input
Imports Api.Parts

''' <summary>
''' The objects of the current address (Objekte tab).
''' </summary>
Public Class AdrObjectItemsControl

    Private Sub dgObjectItems_MouseDoubleClick(sender As Object, e As MouseButtonEventArgs) Handles dgObjectItems.MouseDoubleClick
        Dim vm = TryCast(DataContext, AddressViewModel)
        If vm IsNot Nothing Then vm.OpenObjectItemWin(TryCast(dgObjectItems.SelectedItem, ObjectItem))
    End Sub

End Class
