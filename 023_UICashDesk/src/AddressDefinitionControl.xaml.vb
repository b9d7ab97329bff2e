' Handles the new, cancel, save and delete clicks of the edit-button bar over the
' address-definition grid, pairing the grid's pending row edit with the FloorScaleViewModel taken
' from DataContext. Cancel and save first finish the grid row edit, then persist the weighing
' device with Save(False). New only moves focus into the grid. Delete refocuses, then saves.
Imports System.Windows.Controls
Imports Ixtelix.Data
Imports Ixtelix.Windows.Controls.Core

Partial Public Class AddressDefinitionControl
#Region "Properties"
    Private ReadOnly Property FloorScaleVM() As FloorScaleViewModel
        Get
            Return TryCast(DataContext, FloorScaleViewModel)
        End Get
    End Property
#End Region

#Region "Methods"
    Private Sub ctrlEditBtns_NewButtonClick(sender As Object, e As Ixtelix.Windows.Controls.Core.CancelRoutedEventArgs) Handles ctrlEditBtns.NewButtonClick
        Me.dgAdrDef.TrySetFocusAndSelectCell()
    End Sub

    Private Sub ctrlEditBtns_CancelButtonClick(sender As Object, e As Ixtelix.Windows.Controls.Core.CancelRoutedEventArgs) Handles ctrlEditBtns.CancelButtonClick
        If FloorScaleVM IsNot Nothing Then
            ' The grid's row edit is dropped first, then the collection's pending changes are
            ' cancelled, and only then is the device saved.
            dgAdrDef.CancelEdit(DataGridEditingUnit.Row)
            FloorScaleVM.StatWeighingMngr.PreDefAddressWDs.Cancel()
            FloorScaleVM.WeighingDevice.Save(False)
        End If
    End Sub

    Private Sub ctrlEditBtns_SaveButtonClick(sender As Object, e As Ixtelix.Windows.Controls.Core.CancelRoutedEventArgs) Handles ctrlEditBtns.SaveButtonClick
        If FloorScaleVM IsNot Nothing Then
            dgAdrDef.CommitEdit(DataGridEditingUnit.Row, True)
            FloorScaleVM.WeighingDevice.Save(False)
        End If
    End Sub

    Private Sub ctrlEditBtns_DeleteButtonClick(sender As Object, e As Ixtelix.Windows.Controls.Core.CancelRoutedEventArgs) Handles ctrlEditBtns.DeleteButtonClick
        Me.dgAdrDef.TrySetFocusCell()
        If FloorScaleVM IsNot Nothing Then
            FloorScaleVM.WeighingDevice.Save(False)
        End If
    End Sub

#End Region

End Class
