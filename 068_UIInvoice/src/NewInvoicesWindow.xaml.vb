' Dialog for a new DocHdr taken from DataContext, whose DialogResult tells the caller whether to
' keep it. Save validates with DataUIHelper.CheckData, and close discards. Both set _buttonClicked
' before calling Close, so Closing skips its prompt. Closing any other way asks Yes/No/Cancel.
' Choosing No, or the Cancel button, clears DocHdrCopyExtensions.CopyInProgress.
Imports System.ComponentModel
Imports System.Windows
Imports Api.Invoice
Imports Ixtelix.Data.Windows.Tools
Imports Ixtelix.UserManagement.Api
Imports Ixtelix.Windows.Controls.Core
Imports Ixtelix.Windows.Tools

Public Class NewInvoicesWindow
    Inherits Ixtelix.UserManagement.UI.UMWindowRights

    ''' <summary>
    ''' Set by the save and close buttons so that Closing does not ask the user again.
    ''' </summary>
    Private _buttonClicked As Boolean = False

    Private ReadOnly Property NewDoc As DocHdr
        Get
            Return TryCast(DataContext, DocHdr)
        End Get
    End Property

    Private Sub InvoiceWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        WinStateSaver.Current.SetWindowSizeAndPosition(Me)
        If Not _buttonClicked Then

            ' Cancel is the default answer and keeps the window open. Yes also keeps it open when
            ' validation fails.
            Select Case MessageBox.Show(InvoiceStrings.MsgQuestionDoYouWantToSaveNewDoc, Me.Title, MessageBoxButton.YesNoCancel, MessageBoxImage.Question, MessageBoxResult.Cancel)
                Case MessageBoxResult.Cancel
                    e.Cancel = True
                Case MessageBoxResult.Yes
                    If Not DataUIHelper.CheckData(NewDoc, Me.Title, True, True) Then
                        e.Cancel = True
                        Return
                    End If
                    Me.DialogResult = True
                Case MessageBoxResult.No
                    DocHdrCopyExtensions.CopyInProgress = False
                    Me.DialogResult = False
            End Select
        End If
    End Sub

    Private Sub InvoiceWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        WinStateSaver.Current.GetWindowSizeAndPosition(Me)
    End Sub

    Private Sub btnControls_CancelButtonClick(sender As Object, e As CancelRoutedEventArgs) Handles btnControls.CancelButtonClick
        DocHdrCopyExtensions.CopyInProgress = False
    End Sub

    Private Sub BtnControls_SaveButtonClick(sender As Object, e As CancelRoutedEventArgs)
        If Not DataUIHelper.CheckData(NewDoc, Me.Title, True, True) Then
            ' Failed validation cancels the routed event and leaves the window open without
            ' setting DialogResult.
            e.Cancel = True
            Return
        End If
        _buttonClicked = True
        Me.DialogResult = True
        Me.Close()
    End Sub

    Private Sub BtnControls_CloseButtonClick(sender As Object, e As CancelRoutedEventArgs)
        _buttonClicked = True
        Me.DialogResult = False
        Me.Close()
    End Sub

End Class
