' Code-behind for the invoice main view. It adapts the toolbar to the data context: a history view
' model gets a read-only layout, and any other data context gets the lock and edit buttons. It
' also swaps the detail control for a detail browser. The windowsState flag records the compact
' layout, where the header, footer, summary and edit-info areas are hidden. originalWindowState
' stores that flag while the browser is open. The browser closes either from the search button or
' from the view model's CloseDocDetailBrowser event, and both routes go through
' OnCloseDocDetailBrowser.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Input
Imports Api.Invoice
Imports Ixtelix.Windows.Controls
Imports Ixtelix.Windows.Tools
Imports UI.Common

Partial Public Class InvoiceMainControl
    Inherits Ixtelix.Windows.Controls.MainControl

    ''' <summary>
    ''' True while the compact layout is active; it is only written by SetWindowState, so it always
    ''' matches the four regions' visibility.
    ''' </summary>
    Private windowsState As Boolean
    ''' <summary>
    ''' Layout state saved when the detail browser opens, so closing the browser can put the layout
    ''' back.
    ''' </summary>
    Private originalWindowState As Boolean


#Region "Constructor"

    Public Sub New()
        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()
    End Sub

#End Region


#Region "Properties"

    ''' <summary>
    ''' Returns Nothing unless the DataContext is an InvoiceViewModel.
    ''' </summary>
    Private ReadOnly Property InvoiceViewModel As InvoiceViewModel
        Get
            Return TryCast(DataContext, InvoiceViewModel)
        End Get
    End Property

    Private ReadOnly Property InvoiceHistoryViewModel As InvoiceHistoryViewModel
        Get
            Return TryCast(DataContext, InvoiceHistoryViewModel)
        End Get
    End Property

    Public Property FilterTextBlockVisibility As Visibility
        Get
            Return txbFilterInfo.Visibility
        End Get
        Set(value As Visibility)
            txbFilterInfo.Visibility = value
        End Set
    End Property


#End Region


#Region "Event-Handlers"

    Private Sub DocMainControl_Loaded(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        ' Skipped in the designer, where the view models are not present.
        If Not DesignerProperties.GetIsInDesignMode(Me) Then
            ' The history view is read-only, so locking, editing and detail search are all hidden
            ' or disabled.
            If TypeOf DataContext Is InvoiceHistoryViewModel Then
                cmdLockDoc.Visibility = Visibility.Hidden
                cmdLockBillingDoc.Visibility = Visibility.Hidden

                Me.CancelButtonVisibility = Visibility.Hidden
                Me.SaveButtonVisibility = Visibility.Hidden
                Me.DeleteButtonVisibility = Visibility.Hidden
                Me.NewButtonVisibility = Visibility.Hidden


                cmdSearch.IsEnabled = False
            Else
                cmdLockDoc.Visibility = Visibility.Visible
                cmdLockBillingDoc.Visibility = Visibility.Visible

                Me.CancelButtonVisibility = Visibility.Visible
                Me.SaveButtonVisibility = Visibility.Visible
                Me.DeleteButtonVisibility = Visibility.Visible
                Me.NewButtonVisibility = Visibility.Visible

                ' Lets the view model close the detail browser through the same path as the search
                ' button.
                AddHandler Me.InvoiceViewModel.CloseDocDetailBrowser, AddressOf OnCloseDocDetailBrowser
            End If
        End If
    End Sub

    Private Sub DocMainControl_CurrentChanged(sender As Object, e As RoutedEventArgs) Handles Me.CurrentChanged
        ' Nothing happens when the current item is empty or is not a document header.
        Dim SelectedDocument As Api.Invoice.DocHdr = TryCast(Me.Current, Api.Invoice.DocHdr)
        If SelectedDocument IsNot Nothing Then
            SelectedDocument.UpdateReportServerVariables()
        End If
    End Sub

    Private Sub DocMainControl_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' F6 only works while the detail control is shown, so the layout state saved while
        ' browsing is not changed behind the browser's back.
        If e.Key = Key.F6 AndAlso Me.InvDetailsControl.Visibility = Visibility.Visible Then
            Me.SetWindowState(Not windowsState)
        End If
    End Sub

    Private Sub cmdSearch_Click(sender As Object, e As RoutedEventArgs) Handles cmdSearch.Click
        If Me.InvDetailsControl.Visibility = Visibility.Visible Then
            cmdSearch.Content = InvoiceStrings.BtnCloseDetailSearch

            Me.InvDetailsControl.Visibility = Visibility.Hidden
            Me.InvDetailsBrowserControl.Visibility = Visibility.Visible

            ' For example, if the layout was normal (False), it is saved as False and forced
            ' compact, and closing the browser restores normal. If it was already compact, it
            ' stays compact after closing.
            originalWindowState = windowsState
            Me.SetWindowState(True)
        Else
            Me.OnCloseDocDetailBrowser()
        End If
    End Sub

    Private Sub OnCloseDocDetailBrowser()
        cmdSearch.Content = InvoiceStrings.BtnDetailSearch

        Me.InvDetailsControl.Visibility = Visibility.Visible
        Me.InvDetailsBrowserControl.Visibility = Visibility.Hidden

        ' Calls SetWindowState only when the current state differs from the saved one.
        If originalWindowState <> windowsState Then
            Me.SetWindowState(originalWindowState)
        End If

    End Sub

#End Region


#Region "Private Methods"

    ''' <summary>
    ''' True hides the header, footer, summary and edit-information areas, and False shows them
    ''' again.
    ''' </summary>
    Private Sub SetWindowState(state As Boolean)
        If state = True Then
            Me.hdControl.Visibility = Windows.Visibility.Hidden
            Me.ftControl.Visibility = Windows.Visibility.Hidden
            Me.Summary.Visibility = Windows.Visibility.Hidden
            Me.gridEditInformation.Visibility = Windows.Visibility.Hidden
        Else
            Me.hdControl.Visibility = Windows.Visibility.Visible
            Me.ftControl.Visibility = Windows.Visibility.Visible
            Me.Summary.Visibility = Windows.Visibility.Visible
            Me.gridEditInformation.Visibility = Windows.Visibility.Visible
        End If
        windowsState = state
    End Sub

#End Region


End Class
