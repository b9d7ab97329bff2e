Imports System.Text
Imports System.Windows
Imports Api.Invoice
Imports UI.Invoice
Imports UI.Common
Imports Ixtelix.Windows.Tools

Partial Public Class CashDeskViewModel

    ''' <summary>
    ''' The sale becomes an invoice to the chosen address, with the document parameter of the cash
    ''' device (source 4, the scale, as the floor scale's invoices): one line per receipt line. The
    ''' cash desk is cleared after the invoice is stored.
    ''' </summary>
    Friend Sub CreateInvoice()
        UIServices.SetBusyState()

        Dim msg As New StringBuilder
        If ReceiptDetailsInternal.Count = 0 Then msg.AppendLine(CashDeskStrings.MsgTxtSelectPart)
        If Address Is Nothing Then msg.AppendLine(CashDeskStrings.MsgTxtSelectAddress)
        If CashDevice Is Nothing OrElse CashDevice.DocParam Is Nothing Then msg.AppendLine(String.Format(CashDeskStrings.MsgTxtSelectDocParamForDevice, CashDevice))
        If msg.Length > 0 Then
            MessageBox.Show(msg.ToString, CashDeskStrings.CashDeskWindowTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Return
        End If

        Dim contactName As String = If(String.IsNullOrWhiteSpace(Address.InvContactFullName), Nothing, Address.InvContactFullName)
        Dim invoiceDoc As DocHdr = App.InvoiceManager.CreateInvoice(CType(CashDevice.DocParam, DocParam), Date.Now, 4, Address.Key, contactName, False)
        For Each detail In ReceiptDetailsInternal.Where(Function(itm) itm.Part IsNot Nothing)
            Dim line As DocDetail = invoiceDoc.DocDetails.AddNew
            line.DetailDate = Date.Now
            line.PartKey = detail.Part.Key
            line.PartName = detail.Part.FullDescD
            line.PartUnits = detail.Partunits
        Next
        If Not invoiceDoc.Save(False) Then Return

        ClearCashDesk()
        If MessageBox.Show(CashDeskStrings.MsgQstOpenInvoiceWindow, CashDeskStrings.CashDeskWindowTitle,
                           MessageBoxButton.YesNo, MessageBoxImage.Information) = MessageBoxResult.Yes Then
            WindowsManager.OpenWindow(Of InvoiceWindow)(New InvoiceViewModel(App) With {.SelDoc = invoiceDoc}, False, "", Nothing, Nothing)
        End If
    End Sub

End Class
