' Exposes the ctrlDocMain control as DocmainControl and saves and restores window geometry across
' Initialized and Closing. On Loaded, it checks the selected document's customer-type number
' against the range 1 to 3.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Threading
Imports Api.Invoice
Imports Ixtelix.Windows.Tools


<Ixtelix.ReportServer.UI.RptButtonsSupport(True, "InvoiceWindowTitle", GetType(ResMngr))>
Public Class InvoiceWindow
    Inherits Ixtelix.UserManagement.UI.UMWindowRights

    Public ReadOnly Property DocmainControl As InvoiceMainControl
        Get
            Return ctrlDocMain
        End Get
    End Property


    Private Sub InvoiceWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        WinStateSaver.Current.SetWindowSizeAndPosition(Me)
    End Sub

    Private Sub InvoiceWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        WinStateSaver.Current.GetWindowSizeAndPosition(Me)
        Me.Tag = $"12|{Common.MenuStrings.MenuItmInvoiceGrp}|{Common.MenuStrings.MenuItmInvoice}"
    End Sub

    Private Sub InvoiceWindow_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' Nothing is checked if DataContext is not an InvoiceViewModel or if no document is
        ' selected.
        Dim mdl = TryCast(DataContext, InvoiceViewModel)
        If mdl IsNot Nothing AndAlso mdl.SelDoc IsNot Nothing Then
            Dim CustTypeNr = mdl.SelDoc.DocParam.GetCustTypeNr
            ' A value outside 1 to 3, such as 0 or 4, is reset to 1. The message still shows the
            ' old value, because CustTypeNr was read before the reset.
            If CustTypeNr < 1 OrElse CustTypeNr > 3 Then
                mdl.SelDoc.DocParam.SetCustTypeNr(1)
                ' The message box is queued at Send priority instead of being shown inline, so
                ' Loaded returns before the modal box appears. The box is owned by this window.
                Dispatcher.BeginInvoke(DispatcherPriority.Send, New DispatcherOperationCallback(Function()
                                                                                                     MessageBox.Show(Me, String.Format(InvoiceStrings.MsgInvalidInvParamCustTypNbr, CustTypeNr), InvoiceStrings.TitleInvalidInvParamCustTypNbr, MessageBoxButton.OK, MessageBoxImage.Information)
                                                                                                     Return Nothing
                                                                                                 End Function), Nothing)
            End If
        End If

    End Sub
End Class
