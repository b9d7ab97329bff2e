' Lists history documents in the footer and opens one shared detail window for them on
' double-click. The window and its InvoiceHistoryViewModel are created on first use and then
' reused, so each later double-click only changes the view model's selected document. The Closed
' handler clears the window field so the next double-click opens a fresh window. The host window's
' Closing handler closes the detail window so it does not outlive its owner.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports Api.Invoice
Imports Ixtelix.Windows
Imports Ixtelix.Windows.Controls
Imports Ixtelix.Windows.Tools
Imports System.Windows.Threading
Imports Api.Common
Imports Ixtelix.Data.Windows

Public Class FooterHistoryControl
    Inherits UserControl

    Public Sub New()
        InitializeComponent()
    End Sub

    Private _invoiceHistoryViewModel As InvoiceHistoryViewModel
    ''' <summary>
    ''' a Window to present in detail the history document selected in <see cref="lstDocHists"/>
    ''' </summary>
    Private _historyWindow As Window

    ''' <summary>
    '''  the current <see cref="InvoiceViewModel"/> which is set as DataContext by the parent control.
    ''' </summary>
    Public ReadOnly Property InvoiceViewModel As InvoiceViewModel
        Get
            Return TryCast(DataContext, InvoiceViewModel)
        End Get
    End Property

    Private Sub FooterHistoryControl_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

        Dim mainwin = UIHelper.GetWindow(Me)
        If (mainwin IsNot Nothing) Then
            ' Removing before adding keeps a single subscription when Loaded fires again, for
            ' example after the control is re-parented.
            RemoveHandler mainwin.Closing, AddressOf win_Closing
            AddHandler mainwin.Closing, AddressOf win_Closing
        End If
    End Sub

    Private Sub win_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs)
        If _historyWindow IsNot Nothing Then
            _historyWindow.Close()
            _historyWindow = Nothing
        End If
    End Sub

    Private Sub lstDocHists_MouseDoubleClick(sender As Object, e As MouseButtonEventArgs) Handles lstDocHists.MouseDoubleClick
        ' Nothing opens until the invoice view model has a selected document.
        If InvoiceViewModel.SelDoc Is Nothing Then Return
        If _invoiceHistoryViewModel Is Nothing Then _invoiceHistoryViewModel = New InvoiceHistoryViewModel(InvoiceViewModel.App, Me.InvoiceViewModel)
        If _historyWindow Is Nothing Then
            _historyWindow = Common.WindowsManager.OpenWindow(Of InvoiceWindow)(_invoiceHistoryViewModel, True, InvoiceStrings.HistoryDocumentWinTitle, Nothing, Nothing)
            AddHandler _historyWindow.Closed, AddressOf win_Closed
        End If

        ' This runs on each double-click, so an already open window switches to the newly chosen
        ' entry; an item that is not a DocHdrHist yields Nothing.
        _invoiceHistoryViewModel.SelDoc = TryCast(lstDocHists.SelectedItem, Api.Invoice.DocHdrHist)
    End Sub

    Private Sub win_Closed(sender As Object, e As System.EventArgs)
        _historyWindow = Nothing
    End Sub

End Class
