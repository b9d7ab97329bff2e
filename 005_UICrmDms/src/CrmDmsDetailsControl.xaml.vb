' Code-behind for the note details panel, whose DataContext is expected to be a CrmDmsViewModel.
' Dropping a single file on DragAndDropBox attaches it to the selected customer note through
' DmsFileHelper, but only after TrySave confirms the note is saved. The file icon's opacity shows
' the drag and attachment state. The priority browser lists only NotePrio items marked CRM or
' Both, through a filter on the FilteredCRMPrios resource.
Imports Ixtelix.Windows.Controls.Core
Imports Ixtelix.Windows.Tools
Imports Ixtelix.Data.Windows.Tools
Imports Ixtelix.Windows.Controls
Imports Api.CrmDms
Imports System.Security.Policy
Imports Ixtelix.Data
Imports Microsoft.Win32
Imports System.Drawing.Imaging
Imports System.Windows.Media.Animation
Imports System.ComponentModel

Public Class CrmDmsDetailsControl
    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

    End Sub
    Private ReadOnly Property CrmDmsViewModel As CrmDmsViewModel
        Get
            ' Nothing when the DataContext is missing or of another type, so handlers check it
            ' before use.
            Return TryCast(DataContext, CrmDmsViewModel)
        End Get
    End Property

    Private Sub CrmDmsDetailsControl_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        Dim CollViewSrc As CollectionViewSource = CType(Me.Resources.Item("FilteredCRMPrios"), CollectionViewSource)
        AddHandler CollViewSrc.Filter, AddressOf CRMPrios_Filter
    End Sub

    Private Sub DragAndDropBox_DragEnter(sender As Object, e As DragEventArgs) Handles DragAndDropBox.DragEnter
        ' Only file-list drops show a copy cursor, but the icon brightens on any drag.
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effects = DragDropEffects.Copy
        Else
            e.Effects = DragDropEffects.None
        End If
        DmsFileIcon.Opacity = 1
    End Sub
    Private Sub DragAndDropBox_Drop(sender As Object, e As DragEventArgs) Handles DragAndDropBox.Drop

        ' Ignores the drop unless a note is selected and TrySave returns True, meaning the note
        ' had no changes or the user agreed and it was saved.
        If CrmDmsViewModel Is Nothing OrElse CrmDmsViewModel.SelCustomerNote Is Nothing OrElse Not DmsFileHelper.TrySave(CrmDmsViewModel.SelCustomerNote, UIHelper.GetWindow(Me)) Then Return

        Dim DroppedFilenames As String() = e.Data.GetData(DataFormats.FileDrop)
        ' Drops of several files are ignored; a single file replaces the note's existing
        ' attachment.
        If DroppedFilenames.Count <= 1 Then
            UIServices.SetBusyState()
            'Load the files into een blytearray using a helper function lateron
            DmsFileHelper.DmsFileFromPath(CrmDmsViewModel.SelCustomerNote, DroppedFilenames.FirstOrDefault)
            CrmDmsViewModel.RefreshDmsFile()
            ' If no attachment ended up in the store, the icon goes back to the dimmed 0.4 used
            ' when nothing is attached.
            If CrmDmsViewModel.SelCustomerNote.DmsStore.Count = 0 Then
                DmsFileIcon.Opacity = 0.4
            End If
        End If

    End Sub
    Private Sub DragAndDropBox_DragLeave(sender As Object, e As DragEventArgs) Handles DragAndDropBox.DragLeave
        dgAndDrpBorder.Effect = Nothing
        If CrmDmsViewModel IsNot Nothing AndAlso Not CrmDmsViewModel.ShowFileIcon Then
            DmsFileIcon.Opacity = 0.4

        End If
    End Sub

    Private Sub iscNoteType_IsEnabledChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles iscNoteType.IsEnabledChanged
        If IsEnabled Then
            ' BeginInvoke queues the move, so focus leaves the note type selector after the
            ' current event has been handled.
            Dispatcher.BeginInvoke(Sub() iscNoteType.MoveFocus(New TraversalRequest(FocusNavigationDirection.Next)))
        End If

    End Sub

    Private Sub iscCRMPrio_BrowserOpening(sender As Object, e As RoutedEventArgs) Handles iscCRMPrio.BrowserOpening
        Dim CollViewSrc As CollectionViewSource = CType(Me.Resources.Item("FilteredCRMPrios"), CollectionViewSource)
        AddHandler CollViewSrc.Filter, AddressOf CRMPrios_Filter
    End Sub

    Private Sub CRMPrios_Filter(sender As Object, e As System.Windows.Data.FilterEventArgs)
        Dim prioItem = TryCast(e.Item, NotePrio)
        If prioItem IsNot Nothing Then
            ' A missing NoteOrCrm is compared as the enum's default value.
            e.Accepted = (prioItem.NoteOrCrm.GetValueOrDefault = PriorityType.CRM) OrElse (prioItem.NoteOrCrm.GetValueOrDefault = PriorityType.Both)
        Else
            e.Accepted = False
        End If
    End Sub

End Class
