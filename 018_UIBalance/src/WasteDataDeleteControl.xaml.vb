' Content of a modal window that marks one `WasteData` as deleted instead of removing it. Delete
' stays disabled until `txtChangeNotice` has text. After a Yes confirmation the code sets
' `DelDate` and `Deleted`, saves the record and closes the host window. Cancel only closes the
' window.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports Api.Balance
Imports Ixtelix.Data
Imports Ixtelix.Windows.Tools

Public Class WasteDataDeleteControl

    ''' <summary>
    ''' Runs on every layout pass, which keeps the Delete button in step with the notice text, and
    ''' it is skipped in the designer.
    ''' </summary>
    Private Sub WeighingDataRecordControl_LayoutUpdated(sender As Object, e As EventArgs) Handles Me.LayoutUpdated
        If Not DesignerProperties.GetIsInDesignMode(Me) Then
            If String.IsNullOrEmpty(txtChangeNotice.Text) Then
                EditBtns.DeleteButtonIsEnabled = False
            Else
                EditBtns.DeleteButtonIsEnabled = True
            End If
        End If
    End Sub

    Private Sub WasteDataDeleteControl_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        EditBtns.CancelButtonIsEnabled = True
        EditBtns.DeleteButtonIsEnabled = False
    End Sub

    Private ReadOnly Property WasteData As WasteData
        Get
            Return TryCast(Me.DataContext, WasteData)
        End Get
    End Property

    Private Sub EditBtns_DeleteButtonClick(sender As Object, e As RoutedEventArgs)

        ' The default answer is No, so only an explicit Yes flags and saves the record.
        If MessageBox.Show(Common.GlobalStrings.MsgQuestionAreYouDelete,
                           BalanceStrings.MsgTitleDeleteExclamation, MessageBoxButton.YesNo,
                           MessageBoxImage.Exclamation, MessageBoxResult.No) = MessageBoxResult.Yes Then

            UIHelper.SetWaitCursor()
            ' `DelDate` gets the local current time.
            WasteData.DelDate = Date.Now
            WasteData.Deleted = True
            WasteData.Save(False)
            UIHelper.RemoveWaitCursor()

            UIHelper.GetWindow(Me).Close()
        End If

    End Sub

    Private Sub EditBtns_CancelButtonClick(sender As Object, e As RoutedEventArgs)
        UIHelper.GetWindow(Me).Close()
    End Sub
End Class
