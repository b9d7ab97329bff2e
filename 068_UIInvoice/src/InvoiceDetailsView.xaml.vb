' Code-behind for the invoice detail grid that handles its layout, focus and keyboard shortcuts on
' behalf of the view model. Column settings are restored through WinStateSaver on load and saved
' when the hosting window closes, and pending row edits are committed when the grid unloads.
' Shortcuts and context-menu clicks call InvoiceDetailsViewModel methods, most of which are given
' the grid itself. The view model is read from DataContext on every use, so handlers stop early
' when it is absent.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports Api.Invoice
Imports Ixtelix.Data
Imports Ixtelix.Windows.Controls.Core
Imports Ixtelix.Windows.Tools
Imports Ixtelix.Windows.Controls

Partial Public Class InvoiceDetailsView


    ''' <summary>
    ''' Returns Nothing when DataContext is not an InvoiceDetailsViewModel, which is why each
    ''' handler checks it first.
    ''' </summary>
    Public ReadOnly Property InvoiceDetailsViewModel() As InvoiceDetailsViewModel
        Get
            Return TryCast(DataContext, InvoiceDetailsViewModel)
        End Get
    End Property

    Private Sub InvoiceDetailsControl_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        WinStateSaver.Current.GetDataGridSettings(dgvDocDetails, True, Nothing)

        Dim win = UIHelper.GetWindow(Me)
        If win IsNot Nothing Then
            ' Removing before adding keeps a single Closing subscription even when Loaded fires
            ' more than once, so settings are not saved twice.
            RemoveHandler win.Closing, AddressOf Win_Closing
            AddHandler win.Closing, AddressOf Win_Closing

            ' The context menu is hidden when the view sits in the history document window, which
            ' is recognised by its title.
            If win.Title = InvoiceStrings.HistoryDocumentWinTitle Then
                subContextMenu.Visibility = Visibility.Collapsed
            End If
        End If
    End Sub

    Private Sub Win_Closing(sender As Object, e As CancelEventArgs)
        WinStateSaver.Current.SetDataGridSettings(dgvDocDetails, True, Nothing)
    End Sub

    Private Sub dgvDocDetails_Unloaded(sender As Object, e As RoutedEventArgs) Handles dgvDocDetails.Unloaded
        Dim dgd = TryCast(sender, DataGrid)
        If dgd IsNot Nothing Then
            ' Commits the current cell and row and leaves edit mode, so a row still being edited
            ' is not lost when the grid leaves the visual tree.
            dgd.CommitEdit(DataGridEditingUnit.Row, True)
        End If
    End Sub

    Private Sub dgvDocDetails_LoadingRow(sender As Object, e As DataGridRowEventArgs) Handles dgvDocDetails.LoadingRow
        Dim d = TryCast(e.Row.Item, DocDetail)
        ' Focusing the grid and then the row lets typing go straight into a newly added line.
        If d IsNot Nothing AndAlso d.IsNew Then
            CType(sender, DataGrid).Focus()
            e.Row.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Sends F8 to the active window and leaves the response to whatever handles that key; the next
    ''' two handlers do the same with F2 and F6.
    ''' </summary>
    Private Sub TextFormattingClick(sender As Object, e As RoutedEventArgs)
        System.Windows.Forms.SendKeys.SendWait("{F8}")
    End Sub

    Private Sub TabModeClick(sender As Object, e As RoutedEventArgs)
        System.Windows.Forms.SendKeys.SendWait("{F2}")
    End Sub

    Private Sub FullScreenClick(sender As Object, e As RoutedEventArgs)
        System.Windows.Forms.SendKeys.SendWait("{F6}")
    End Sub

    Private Sub PastTextModuleClick(sender As Object, e As RoutedEventArgs)
        If InvoiceDetailsViewModel Is Nothing Then
            Return
        End If

        ' Pasting needs a current cell in edit mode whose content is a RichTextBoxWrapperControl;
        ' otherwise nothing happens.
        If dgvDocDetails.CurrentColumn Is Nothing Then
            Return
        End If

        If Not dgvDocDetails.IsEditing Then
            Return
        End If

        Dim index = dgvDocDetails.CurrentColumn.DisplayIndex
        Dim cell = TryCast(dgvDocDetails.ColumnFromDisplayIndex(index).GetCellContent(dgvDocDetails.CurrentItem), RichTextBoxWrapperControl)
        If cell Is Nothing Then
            Return
        End If

        InvoiceDetailsViewModel.PastTextModule(cell)
    End Sub

    ''' <summary>
    ''' Runs on the tunnelling pass, before the grid's own key handling. Checks run in order, and
    ''' the first match marks the key handled and stops.
    ''' </summary>
    Private Sub dgvDocDetails_PreviewKeyDown(sender As Object, e As KeyEventArgs) Handles dgvDocDetails.PreviewKeyDown
        If InvoiceDetailsViewModel Is Nothing Then
            Return
        End If

        If e.Key = Key.Tab Then
            ' Tab is consumed only when focus could be moved to the first cell; otherwise the
            ' grid's normal Tab navigation goes ahead.
            If dgvDocDetails.TryFocusToFirstCell() Then
                e.Handled = True
                Return
            End If
        End If

        ' Example: with 5 rows and row 4 selected, Down appends an article instead of moving. An
        ' empty grid (Count 0, SelectedIndex -1) matches too. Modifiers are not checked, so
        ' Ctrl+Down on the last row also appends and never reaches MoveDown.
        If e.Key = Key.Down AndAlso dgvDocDetails.SelectedIndex = dgvDocDetails.Items.Count - 1 Then
            InvoiceDetailsViewModel.AttachArticle(dgvDocDetails)
            e.Handled = True
            Return
        End If

        ' Whole-line copy and paste apply only when the key came from a cell itself, so Ctrl+C and
        ' Ctrl+V inside a cell editor keep their text behaviour.
        If e.IsKeyCtrlDown AndAlso e.Key = Key.C AndAlso TypeOf e.OriginalSource Is DataGridCell Then
            InvoiceDetailsViewModel.CopyLine(dgvDocDetails)
            e.Handled = True
            Return
        End If

        If e.IsKeyCtrlDown AndAlso e.Key = Key.V AndAlso TypeOf e.OriginalSource Is DataGridCell Then
            InvoiceDetailsViewModel.PasteLine(dgvDocDetails)
            e.Handled = True
            Return
        End If

        If e.IsKeyCtrlDown AndAlso e.Key = Key.Insert Then
            InvoiceDetailsViewModel.InsertArticle(dgvDocDetails)
            e.Handled = True
            Return
        End If

        ' While Alt is held, WPF reports the pressed key in SystemKey, so Alt combinations test
        ' that property instead of Key.
        If e.IsKeyAltDown AndAlso e.SystemKey = Key.Insert Then
            InvoiceDetailsViewModel.AttachArticle(dgvDocDetails)
            e.Handled = True
            Return
        End If

        If e.IsKeyCtrlDown AndAlso e.Key = Key.Delete Then
            InvoiceDetailsViewModel.DeletePosition(dgvDocDetails)
            e.Handled = True
            Return
        End If

        ' The exact Modifiers comparison accepts Ctrl alone and rejects combinations that also
        ' hold Shift or Alt.
        If Keyboard.Modifiers = ModifierKeys.Control AndAlso e.Key = Key.Up Then
            InvoiceDetailsViewModel.MoveUp(dgvDocDetails)
            e.Handled = True
            Return
        End If

        If Keyboard.Modifiers = ModifierKeys.Control AndAlso e.Key = Key.Down Then
            InvoiceDetailsViewModel.MoveDown(dgvDocDetails)
            e.Handled = True
            Return
        End If

        If Keyboard.Modifiers = ModifierKeys.Control AndAlso e.Key = Key.Space Then
            InvoiceDetailsViewModel.InsertText(dgvDocDetails)
            e.Handled = True
            Return
        End If

        If Keyboard.Modifiers = ModifierKeys.Alt AndAlso e.SystemKey = Key.Space Then
            InvoiceDetailsViewModel.AttachText(dgvDocDetails)
            e.Handled = True
            Return
        End If

        If Keyboard.Modifiers = ModifierKeys.Alt AndAlso e.SystemKey = Key.M Then
            InvoiceDetailsViewModel.InsertArticleManually(dgvDocDetails)
            e.Handled = True
            Return
        End If

        ' Alt+Shift+M fails the exact Alt test above and lands here.
        If e.IsKeyAltDown AndAlso e.IsKeyShiftDown AndAlso e.SystemKey = Key.M Then
            InvoiceDetailsViewModel.AttachArticleManually(dgvDocDetails)
            e.Handled = True
            Return
        End If

        If e.IsKeyCtrlDown AndAlso e.IsKeyAltDown AndAlso e.Key = Key.T Then
            InvoiceDetailsViewModel.ChangeToTitle()
            e.Handled = True
            Return
        End If

        If e.IsKeyCtrlDown AndAlso e.IsKeyAltDown AndAlso e.Key = Key.Z Then
            InvoiceDetailsViewModel.ChangeToTotal()
            e.Handled = True
            Return
        End If

        If e.IsKeyCtrlDown AndAlso e.IsKeyAltDown AndAlso e.Key = Key.Enter Then
            InvoiceDetailsViewModel.InsertPageBreak(dgvDocDetails)
            e.Handled = True
            Return
        End If

        ' F10 in particular arrives as a system key, so each function key is tested on both
        ' SystemKey and Key.
        If e.SystemKey = Key.F9 Or e.Key = Key.F9 Then
            InvoiceDetailsViewModel.InsertArticle(dgvDocDetails)
            e.Handled = True
            Return
        End If

        If e.SystemKey = Key.F10 Or e.Key = Key.F10 Then
            InvoiceDetailsViewModel.AttachArticle(dgvDocDetails)
            e.Handled = True
            Return
        End If

        If e.SystemKey = Key.F11 Or e.Key = Key.F11 Then
            InvoiceDetailsViewModel.InsertContainer(dgvDocDetails)
            e.Handled = True
            Return
        End If

        If e.SystemKey = Key.F12 Or e.Key = Key.F12 Then
            InvoiceDetailsViewModel.AttachContainer(dgvDocDetails)
            e.Handled = True
            Return
        End If

        If Keyboard.Modifiers = ModifierKeys.Control AndAlso e.Key = Key.Z Then
            InvoiceDetailsViewModel.BackToNormalFormat()
            e.Handled = True
            Return
        End If

        If Keyboard.Modifiers = ModifierKeys.Control AndAlso e.Key = Key.T Then
            InvoiceDetailsViewModel.InsertTextModule(dgvDocDetails)
            e.Handled = True
            Return
        End If

        If Keyboard.Modifiers = ModifierKeys.Alt AndAlso e.SystemKey = Key.T Then
            InvoiceDetailsViewModel.AttachTextModule(dgvDocDetails)
            e.Handled = True
            Return
        End If

        If e.IsKeyCtrlDown AndAlso e.IsKeyShiftDown AndAlso e.Key = Key.T Then
            ' Reuses the menu handler and its preconditions, but the key is marked handled even
            ' when that handler returns without pasting.
            PastTextModuleClick(sender, e)
            e.Handled = True
            Return
        End If
    End Sub

    Private Sub subContextMenu_Loaded(sender As Object, e As RoutedEventArgs) Handles subContextMenu.Loaded
        ' When the context menu loads, focus goes back to the grid and its selection is cleared.
        dgvDocDetails.Focus()
        dgvDocDetails.SelectedItem = Nothing
    End Sub
End Class
