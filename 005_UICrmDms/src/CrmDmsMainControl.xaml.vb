' Code-behind for the main CRM view, which holds the dgvCrms grid and the details control. On load
' it subscribes to the owning window's Closing event so that temp copies of opened attachments are
' cleaned up. It also moves focus into the note type selector when the view opens or a new entry
' starts.
Imports Api.CrmDms
Imports Ixtelix.Windows.Tools
Imports Ixtelix.Windows.Controls
Imports Ixtelix.Windows.Controls.Core
Imports Ixtelix.Data
Imports Ixtelix.Data.Windows.Tools
Imports Ixtelix.UserManagement.Api


Partial Public Class CrmDmsMainControl

    Public Sub New()
        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()


    End Sub

    Private Sub CrmDmsMainControl_Loaded(sender As Object, e As RoutedEventArgs) Handles MyBase.Loaded
        If Not ComponentModel.DesignerProperties.GetIsInDesignMode(Me) Then
            ' Removing first keeps a single subscription when Loaded fires more than once.
            RemoveHandler UIHelper.GetWindow(Me).Closing, AddressOf Win_closing
            AddHandler UIHelper.GetWindow(Me).Closing, AddressOf Win_closing
            FocusNoteType()

        End If

    End Sub

    Private Sub Win_closing(sender As Object, e As ComponentModel.CancelEventArgs)
        ' Cancels closing when DeleteDmsStoreTempDir reports that a temp file could not be
        ' deleted, so the user can close the open attachment first.
        If Not DmsFileHelper.DeleteDmsStoreTempDir Then
            e.Cancel = True
        End If
    End Sub


    Private Sub dgvCrms_Sorting(sender As Object, e As DataGridSortingEventArgs) Handles dgvCrms.Sorting

        Dim cView As ComponentModel.IEditableCollectionView = TryCast(CollectionViewSource.GetDefaultView(dgvCrms.ItemsSource), ComponentModel.IEditableCollectionView)
        If cView Is Nothing Then Exit Sub

        ' Swallows the sort while a row is being added or edited, because the view cannot be
        ' re-sorted during a pending add or edit.
        If cView.IsAddingNew OrElse cView.IsEditingItem Then
            e.Handled = True
        End If

    End Sub

    Private Sub EditButtonsCtrlContactDet_NewButtonClick(sender As Object, e As CancelRoutedEventArgs)
        FocusNoteType()
        Dim vm = TryCast(DataContext, CrmDmsViewModel)
        If vm IsNot Nothing Then
            vm.SetAdrKey()
        End If
    End Sub

    Public Sub FocusNoteType()
        ' Focus moves only when the details panel is enabled, and the move is queued through the
        ' dispatcher.
        If ctrlCrmDmsDets.IsEnabled Then
            Dispatcher.BeginInvoke(Sub() ctrlCrmDmsDets.iscNoteType.MoveFocus(New TraversalRequest(FocusNavigationDirection.Next)))
        End If
    End Sub

End Class
