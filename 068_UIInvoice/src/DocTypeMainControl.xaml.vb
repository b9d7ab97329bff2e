' Code-behind for the document type view: it copies the grid's selection into the view model's
' current document type and, when the control becomes current, passes that type's key to a report
' server variable.
Imports Api.Invoice

Partial Public Class DocTypeMainControl
    Inherits Ixtelix.Windows.Controls.MainControl

#Region "Properties"
    Public ReadOnly Property DocTypeViewModel As DocTypeViewModel
        Get
            ' Returns Nothing when DataContext is not a DocTypeViewModel, so both handlers check
            ' it first.
            Return TryCast(DataContext, DocTypeViewModel)
        End Get
    End Property
#End Region

#Region "Event"
    Private Sub edgDocTypes_SelectionChanged(sender As Object, e As System.Windows.Controls.SelectionChangedEventArgs) Handles edgDocTypes.SelectionChanged
        If DocTypeViewModel Is Nothing OrElse DocTypeViewModel.CurrentDocType Is Nothing Then Return
        ' Only selection changes raised by the grid itself are copied, not ones bubbling up from
        ' controls inside it.
        If e.OriginalSource Is edgDocTypes Then DocTypeViewModel.CurrentDocType = CType(edgDocTypes.SelectedItem, DocType)
    End Sub
    Private Sub DocTypeMainControl_CurrentChanged(sender As Object, e As System.Windows.RoutedEventArgs) Handles Me.CurrentChanged
        If DocTypeViewModel Is Nothing OrElse DocTypeViewModel.CurrentDocType Is Nothing Then Return
        DocTypeViewModel.InvoiceManager.Application.ReportServer.Variables.Update(Ixtelix.ReportServer.Api.RptVariables.InvDocTypeKey, DocTypeViewModel.CurrentDocType.Key)
    End Sub
#End Region
End Class
