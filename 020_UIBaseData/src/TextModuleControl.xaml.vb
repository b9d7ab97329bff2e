' Shows TextBlock items from the DataContext in a grid with a live name filter, and displays the
' selected item's RTF description next to it. Selection changes flow through CurrentTextBlock,
' whose setter keeps the grid selection and the description box in step. Each change in the search
' box reruns the filter; an empty or whitespace search restores the full list and the placeholder
' text. A double-click on the grid is passed on to the host as DGMouseDoubleClick.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls.Primitives
Imports System.Windows.Input
Imports Api.Base
Imports Ixtelix.Windows.Controls
Imports Ixtelix.Windows.Controls.Core
Imports Ixtelix.Windows.Tools
Imports UI.Common
Imports UI.Common.Windows.Dialogs

''' <summary>
''' Interaction logic for TextModuleControl.xaml
''' </summary>
Partial Public Class TextModuleControl


    Private ReadOnly Property SelectedItem As TextBlock
        Get
            Return TryCast(dgvTextBlocks.SelectedItem, TextBlock)
        End Get
    End Property


    Public Property CurrentTextBlock As TextBlock
        Get
            If Not TypeOf dgvTextBlocks.SelectedItem Is TextBlock Then Return Nothing
            Return SelectedItem
        End Get
        Set(value As TextBlock)
            ' Changing the grid selection raises SelectionChanged, which re-enters this setter
            ' once with the same item; the selection is then unchanged, so no further event
            ' follows.
            dgvTextBlocks.SelectedItem = value
            If value IsNot Nothing Then
                TxtTBDesc.RtfText = value.TBDescD
            Else
                TxtTBDesc.RtfText = String.Empty
            End If
        End Set
    End Property

    Public ReadOnly Property TextBlocks As TextBlocks
        Get
            ' Every read re-applies the name sort to the collection before returning it; the cast
            ' fails if DataContext holds another type.
            CType(DataContext, TextBlocks).Sort = "TBName"
            Return CType(DataContext, TextBlocks)
        End Get
    End Property

    Private Sub dgvTextBlocks_DataContextChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles dgvTextBlocks.DataContextChanged
        If e.NewValue Is Nothing Then
            dgvTextBlocks.ItemsSource = Nothing
            Return
        End If
        dgvTextBlocks.ItemsSource = TextBlocks
    End Sub

    Private Sub dgvTextBlocks_SelectionChanged(sender As Object, e As System.Windows.Controls.SelectionChangedEventArgs) Handles dgvTextBlocks.SelectionChanged
        ' SelectionChanged bubbles up from nested selectors, so only the grid's own selection
        ' updates the description.
        If e.Source Is dgvTextBlocks Then CurrentTextBlock = SelectedItem
    End Sub


    Private Sub SearchApply_Click(sender As Object, e As RoutedEventArgs)
        UIHelper.SetWaitCursor()
        SearchApply()
        UIHelper.RemoveWaitCursor()
    End Sub

    Private Sub SearchClear_Click(sender As Object, e As RoutedEventArgs)
        UIHelper.SetWaitCursor()
        SearchClear()
        tbxSearch.Text = String.Empty
        tbxSearch.Focus()
        UIHelper.RemoveWaitCursor()
    End Sub

    Private Sub SearchClear()

        If DataContext Is Nothing Then
            Return
        End If

        ' Rebinding to DataContext itself brings back the unfiltered list.
        dgvTextBlocks.ItemsSource = DataContext
        CurrentTextBlock = Nothing
        TxtSuchen.Text = "Suchen..."
    End Sub

    Private Sub SearchApply()

        If String.IsNullOrWhiteSpace(tbxSearch.Text) Then
            SearchClear()
            Return
        End If

        TxtSuchen.Text = String.Empty

        Dim FoundRows As IEnumerable(Of TextBlock)

        ' Matching is a case-insensitive substring test on TBName, so a search of "kopf" matches
        ' "Briefkopf". The query is deferred and runs again on Count and when the grid enumerates
        ' it.
        FoundRows =
                                From TextBlocks As TextBlock In TextBlocks
                                Where (TextBlocks.TBName.ToLower().Contains(tbxSearch.Text.ToLower()))

        If FoundRows IsNot Nothing And FoundRows.Count <> 0 Then

            dgvTextBlocks.ItemsSource = FoundRows

        Else

            dgvTextBlocks.ItemsSource = Nothing

        End If
        ' Refreshes the description from whatever item the rebound grid has selected, if any.
        If SelectedItem IsNot Nothing Then
            TxtTBDesc.RtfText = SelectedItem.TBDescD
        End If
    End Sub

    Private Sub tbxSearch_TextChanged(sender As Object, e As System.Windows.Controls.TextChangedEventArgs) Handles tbxSearch.TextChanged
        UIHelper.SetWaitCursor()
        SearchApply()
        UIHelper.RemoveWaitCursor()
    End Sub

    Private Sub TextModuleControl_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' On load, a selection made before the control appeared is pushed into the description
        ' box.
        CurrentTextBlock = SelectedItem
        tbxSearch.Focus()
        tbxSearch.SelectAll()
    End Sub

    Public Event DGMouseDoubleClick()

    Private Sub dgvTextBlocks_MouseDoubleClick(sender As Object, e As MouseButtonEventArgs) Handles dgvTextBlocks.MouseDoubleClick

        RaiseEvent DGMouseDoubleClick()

    End Sub
End Class
