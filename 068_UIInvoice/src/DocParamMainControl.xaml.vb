' Ties a grid of document parameters to the view model taken from the DataContext and to the
' tabbed detail control. On load, the first parameter in the grid is selected and focus goes to
' its first cell. Picking a row in the grid stores it as the view model's current parameter. When
' the current item changes, focus moves to the name box. After the New button, the number-related
' flags of the current parameter are copied into their checkboxes. After a data refresh, the view
' model is told its current parameter changed. Every handler does nothing while the DataContext is
' not a DocParamViewModel.
Option Explicit On
Option Infer Off
Option Strict On

Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports Api.Common
Imports Api.Invoice
Imports Ixtelix.Windows.Controls
Imports Ixtelix.Windows.Controls.Core

Partial Public Class DocParamEditor
    Inherits MainControl

#Region " Properties "
#Region " Public "
    ''' <summary>
    ''' TryCast returns Nothing instead of throwing when the DataContext is missing or of another
    ''' type, which is why each handler tests this property first.
    ''' </summary>
    Public ReadOnly Property DocParamViewModel As DocParamViewModel
        Get
            Return TryCast(DataContext, DocParamViewModel)
        End Get
    End Property
#End Region
#End Region '-- END OF Properties

#Region " Methods "
#Region " Public "
#End Region
#Region " Private "
    Private Sub edgDocParams_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles edgDocParams.SelectionChanged
        ' SelectionChanged bubbles up from selectors nested inside the grid, so the OriginalSource
        ' test keeps their events from replacing the current parameter. The update also runs only
        ' while a current parameter already exists.
        If Me.DocParamViewModel IsNot Nothing AndAlso Me.DocParamViewModel.CurrentDocParam IsNot Nothing AndAlso e.OriginalSource Is Me.edgDocParams Then
            Me.DocParamViewModel.CurrentDocParam = CType(Me.edgDocParams.SelectedItem, DocParam)
        End If
    End Sub
    Private Sub DocParamMainControl_CurrentChanged(sender As Object, e As RoutedEventArgs) Handles Me.CurrentChanged
        ' Focus goes to the name box only when there is a current parameter to edit.
        If Me.DocParamViewModel IsNot Nothing AndAlso Me.DocParamViewModel.CurrentDocParam IsNot Nothing Then
            Me.tbInvoiceParameterDetailsControl.ctrlBaseDetailsControl.txtParamName.Focus()
        End If
    End Sub
    Private Sub DocParamMainControl_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' An empty collection leaves the selection and focus untouched, so FirstOrDefault here
        ' always yields a real item.
        If Me.DocParamViewModel IsNot Nothing AndAlso Me.DocParamViewModel.InvoiceManager.DocParams.Count <> 0 Then
            Me.edgDocParams.SelectedItem = Me.DocParamViewModel.InvoiceManager.DocParams.FirstOrDefault
            Me.edgDocParams.TryFocusToFirstCell()
        End If
    End Sub
    Private Sub DocParamMainControl_ButtonClick(sender As Object, e As ButtonClickRoutedEventArgs) Handles Me.ButtonClick
        If Me.DocParamViewModel IsNot Nothing AndAlso Me.DocParamViewModel.CurrentDocParam IsNot Nothing Then
            ' The checkboxes are only set to checked, never cleared. For example, with UseDocNbr
            ' True and DocNbrManual False, chkUseDocNbr becomes checked and chkDocNbrManual keeps
            ' whatever state it had.
            If e.Button = ButtonType.New Then
                If Me.DocParamViewModel.CurrentDocParam.UseDocNbr = True Then
                    Me.tbInvoiceParameterDetailsControl.ctrlBaseDetailsControl.chkUseDocNbr.IsChecked = True
                End If
                If Me.DocParamViewModel.CurrentDocParam.DocNbrManual = True Then
                    Me.tbInvoiceParameterDetailsControl.ctrlBaseDetailsControl.chkDocNbrManual.IsChecked = True
                End If
                If Me.DocParamViewModel.CurrentDocParam.DocNbrCentral = True Then
                    Me.tbInvoiceParameterDetailsControl.ctrlBaseDetailsControl.chkDocCentral.IsChecked = True
                End If

                If Me.DocParamViewModel.CurrentDocParam.UseInvNbr = True Then
                    Me.tbInvoiceParameterDetailsControl.ctrlBaseDetailsControl.chkUseInvNbr.IsChecked = True
                End If
                If Me.DocParamViewModel.CurrentDocParam.InvNbrManual = True Then
                    Me.tbInvoiceParameterDetailsControl.ctrlBaseDetailsControl.chkInvNbrManual.IsChecked = True
                End If
                If Me.DocParamViewModel.CurrentDocParam.InvNbrCentral = True Then
                    Me.tbInvoiceParameterDetailsControl.ctrlBaseDetailsControl.chkInvCentral.IsChecked = True
                End If

                If Me.DocParamViewModel.CurrentDocParam.UseAccNbr = True Then
                    Me.tbInvoiceParameterDetailsControl.ctrlBaseDetailsControl.chkUseAccNbr.IsChecked = True
                End If
                If Me.DocParamViewModel.CurrentDocParam.AccNbrCentral = True Then
                    Me.tbInvoiceParameterDetailsControl.ctrlBaseDetailsControl.chkAccNbrCentral.IsChecked = True
                End If
            End If
        End If
    End Sub
    Private Sub DocParamMainControl_AfterRefreshData(sender As Object, e As RoutedEventArgs) Handles Me.AfterRefreshData
        ' Lets the view model refresh whatever depends on the current parameter once the reloaded
        ' data is in place.
        If Me.DocParamViewModel IsNot Nothing Then
            Me.DocParamViewModel.CurrentDocParamChanged()
        End If
    End Sub
#End Region
#End Region '-- END OF Methods
End Class
