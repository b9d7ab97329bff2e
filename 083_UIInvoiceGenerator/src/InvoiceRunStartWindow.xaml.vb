' Window for starting an invoice run, backed by an InvoiceRunStartViewModel in its DataContext.
' Closing is refused with an information message while the view model reports IsInProgress.
' Otherwise the window's size and position are saved. On initialization the saved geometry is
' restored and Tag gets a pipe-separated entry built from "13" and two menu strings.
Imports Ixtelix.ReportServer.UI
Imports UI.Common
Imports UI.Invoice
Imports Ixtelix.Tasks
Imports Ixtelix.Windows.Tools
Imports System.ComponentModel
Imports Ixtelix.Tasks.Wpf
Imports Ixtelix.UserManagement.UI
Imports System.Windows

<RptButtonsSupport(True, NameOf(InvoiceGeneratorStrings.InvoiceRunStartWindowTitle), GetType(ResMngr))>
Partial Public Class InvoiceRunStartWindow
    Inherits UMWindowRights


    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

    End Sub

#Region "Window Events"

    Private Sub InvoiceRunStartWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing

        If TryCast(DataContext, InvoiceRunStartViewModel).IsInProgress Then
            ' Cancelling keeps the window open, so geometry is saved only on a close that actually
            ' happens.
            e.Cancel = True
            MessageBox.Show("Schliessen des Fensters nicht erlaubt, es wird gerade ein Fakturalauf ausgeführt.", InvoiceGeneratorStrings.InvoiceRunStartWindowTitle, MessageBoxButton.OK, MessageBoxImage.Information)
        Else
            WinStateSaver.Current.SetWindowSizeAndPosition(Me)
        End If
    End Sub

    Private Sub InvoiceRunStartWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized

        WinStateSaver.Current.GetWindowSizeAndPosition(Me)

        ' With group "G" and item "I" this produces "13|G|I".
        Tag = String.Format("13|{0}|{1}", MenuStrings.MenuItmInvoiceGrp, MenuStrings.MenuItmInvRun)

    End Sub

#End Region

End Class
