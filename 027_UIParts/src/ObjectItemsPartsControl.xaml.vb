' Shows object-item-to-part rows in a data grid and uses the ObjectItemsViewModel found in
' DataContext. On load, grid settings are restored and a cell gets focus when a row is selected.
' On unload, open row edits are committed, grid settings are saved and the view model removes
' empty rows.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports Ixtelix.Windows.Controls.Core
Imports Ixtelix.Windows.Tools


''' <summary>
''' Interaktionslogik für ObjectItemsPartsControl.xaml
''' </summary>
Partial Public Class ObjectItemsPartsControl

   Public Sub New()
      InitializeComponent()
   End Sub

   ''' <summary>
   ''' Nothing when DataContext is unset or of another type, so callers check it first.
   ''' </summary>
   Private ReadOnly Property ObjectItemsViewModel As ObjectItemsViewModel
      Get
         Return TryCast(DataContext, ObjectItemsViewModel)
      End Get
   End Property

   Private Sub ObjectItemsPartsControl_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
      ' Skipped in design mode.
      If Not DesignerProperties.GetIsInDesignMode(Me) AndAlso Me.ObjectItemsViewModel IsNot Nothing AndAlso Me.ObjectItemsViewModel.SelObjectItmsToPart IsNot Nothing Then
         dgObjItemsToParts.TrySetFocusCell()
      End If
   End Sub

   Private Sub ObjectItemsPartsControl_Unloaded(sender As Object, e As RoutedEventArgs) Handles Me.Unloaded
      If Me.ObjectItemsViewModel IsNot Nothing Then
         Me.ObjectItemsViewModel.RemoveEmptyObjectItemsToPart()
      End If
   End Sub

   Private Sub dgObjItemsToParts_Loaded(sender As Object, e As RoutedEventArgs) Handles dgObjItemsToParts.Loaded
      WinStateSaver.Current.GetDataGridSettings(dgObjItemsToParts, False, Nothing)
   End Sub

   Private Sub dgObjItemsToParts_Unloaded(sender As Object, e As RoutedEventArgs) Handles dgObjItemsToParts.Unloaded
      ' Commits the row still being edited before the grid goes away.
      dgObjItemsToParts.CommitEdit(DataGridEditingUnit.Row, True)
      WinStateSaver.Current.SetDataGridSettings(dgObjItemsToParts, False, Nothing)
   End Sub

End Class
