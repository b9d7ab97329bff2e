' Puts focus into the article selector's text box as soon as that selector loads.
Imports System.Windows
Imports Ixtelix.Windows.Controls

Partial Public Class InvoiceDetailsDataGridStyles

    Private Sub IscArticle_Loaded(sender As Object, e As RoutedEventArgs)
        CType(sender, ItemSelectControl).SetFocusInTextBox()
    End Sub
End Class
