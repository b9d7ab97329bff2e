' Forwards user gestures to the InvoiceDetailsBrowserViewModel held in DataContext:
' double-clicking a grid row with a selected detail calls SelectDocDetail, Return in the search
' box runs SearchDocDetailCommand, and becoming visible moves keyboard focus to the search field.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Threading

Public Class InvoiceDetailsBrowserControl

    Public Sub New()
        InitializeComponent()
    End Sub

#Region "Properties"
    Private ReadOnly Property InvoiceDetailsBrowserViewModel As InvoiceDetailsBrowserViewModel
        Get
            ' Yields Nothing when DataContext is unset or of another type, which the double-click
            ' handler checks before use.
            Return TryCast(DataContext, InvoiceDetailsBrowserViewModel)
        End Get
    End Property
#End Region

#Region "Event Handler"

    Private Sub Row_PreviewMouseDoubleClick(sender As Object, e As MouseButtonEventArgs)
        If (TypeOf e.Source Is DataGridRow AndAlso (InvoiceDetailsBrowserViewModel IsNot Nothing AndAlso InvoiceDetailsBrowserViewModel.SelDocDet IsNot Nothing)) Then
            InvoiceDetailsBrowserViewModel.SelectDocDetail()
        End If
    End Sub

    Private Sub ApplySearchKeyDownHandler(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Return Then
            If InvoiceDetailsBrowserViewModel.SearchDocDetailCommand.CanExecute(Nothing) Then
                InvoiceDetailsBrowserViewModel.SearchDocDetailCommand.Execute(Nothing)
            End If
            ' Return is marked handled even when the command cannot execute, so the key is not
            ' processed further.
            e.Handled = True
        End If
    End Sub

    Private Sub InvoiceDetailsBrowserControl_IsVisibleChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles Me.IsVisibleChanged
        If Visibility = Visibility.Visible Then
            ' Queued at Render priority so focus is set once pending dispatcher work ahead of it
            ' has run.
            Dispatcher.BeginInvoke(Sub()
                                       Me.tbxSearchField.Focus()
                                       Keyboard.Focus(Me.tbxSearchField)
                                   End Sub, Windows.Threading.DispatcherPriority.Render)
        End If
    End Sub
#End Region

End Class
