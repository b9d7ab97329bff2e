' Lets the user press Ctrl+T in either of two header rich text boxes to replace the box's whole
' content with a text module looked up from the selected text. Both handlers take the same path:
' get the view model from the DataContext, pass the selection to
' InvoiceDetailsViewModel.GetTextModule, and load any non-blank result as RTF.
Imports Ixtelix.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Controls

Public Class HeaderControl

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' DirectCast yields Nothing when no DataContext is set, which the handlers check before use; a
    ''' DataContext of another type throws.
    ''' </summary>
    Private ReadOnly Property InvoiceViewModel As InvoiceViewModel
        Get
            Return DirectCast(DataContext, InvoiceViewModel)
        End Get
    End Property

    Private Sub HeaderText1_PreviewKeyDown(sender As Object, e As KeyEventArgs)

        If Me.InvoiceViewModel Is Nothing Then
            Exit Sub
        End If

        ' The modifier test is an exact match, so Ctrl+Shift+T or Ctrl+Alt+T does not trigger
        ' expansion.
        If (Keyboard.Modifiers = ModifierKeys.Control AndAlso e.Key = Key.T) Then
            Dim selectedExpression = HeaderText1.Selection.Text
            Dim expandedModule = Me.InvoiceViewModel.InvoiceDetailsViewModel.GetTextModule(selectedExpression)
            If Not String.IsNullOrWhiteSpace(expandedModule) Then
                HeaderText1.RtfText = expandedModule
                HeaderText1.SelectAll()
            End If
            ' Marked handled even when no module was found, so Ctrl+T never reaches the box's own
            ' key handling.
            e.Handled = True
        End If

    End Sub

    Private Sub HeaderText2_PreviewKeyDown(sender As Object, e As KeyEventArgs)

        If Me.InvoiceViewModel Is Nothing Then
            Exit Sub
        End If

        If (Keyboard.Modifiers = ModifierKeys.Control AndAlso e.Key = Key.T) Then
            Dim selectedExpression = HeaderText2.Selection.Text
            Dim expandedModule = Me.InvoiceViewModel.InvoiceDetailsViewModel.GetTextModule(selectedExpression)
            If Not String.IsNullOrWhiteSpace(expandedModule) Then
                HeaderText2.RtfText = expandedModule
                HeaderText2.SelectAll()
            End If
            e.Handled = True
        End If

    End Sub

End Class
