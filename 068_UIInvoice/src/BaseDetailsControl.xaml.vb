' Edits the numbering settings of a DocParam that is taken from the DataContext. Three groups of
' checkboxes choose how document, invoice and account numbers are assigned. Three filtered
' collection views feed the matching numbering pickers. Each Checked handler sets its own flag to
' true and its sibling flags to false, so changes made here leave one active mode per group. When
' the DataContext changes, the checkboxes are set from the stored flags. Typing into a
' start-number box asks for confirmation once, and that permission lasts until the next save or
' the next DataContext change.
Imports Api.Invoice
Imports Api.Base
Imports Ixtelix
Imports Ixtelix.Data
Imports Ixtelix.Windows.Controls
Imports Ixtelix.Windows.Tools
Imports System.ComponentModel
Imports Ixtelix.Core
Imports System.Windows
Imports System.Windows.Data
Imports System.Windows.Controls.Primitives
Imports System.Windows.Input

Public Class BaseDetailsControl

    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Cached DocParam. Because the field is declared WithEvents, assigning it moves the
    ''' AfterSaving subscription to the new instance. AfterSaving is therefore only heard for a
    ''' context after the property has been read at least once.
    ''' </summary>
    Private WithEvents _docParam As DocParam
    Public ReadOnly Property DocParam() As DocParam
        Get
            ' The cache is refreshed only when the DataContext differs from it. A DataContext of
            ' another type yields Nothing, which the handlers below check before use.
            If (_docParam IsNot Me.DataContext) Then
                _docParam = TryCast(Me.DataContext, DocParam)
            End If
            Return _docParam
        End Get
    End Property

    Private Sub BaseDetailsControl_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        ' The filters are attached here, once the XAML resources exist. Without them each view
        ' would list every numbering instead of only those of its kind.
        AddHandler CType(Me.Resources("FilteredDocNumberings"), CollectionViewSource).Filter, AddressOf DocNumbering_Filter

        AddHandler CType(Me.Resources("FilteredInvNumberings"), CollectionViewSource).Filter, AddressOf InvNumbering_Filter

        AddHandler CType(Me.Resources("FilteredAccNumberings"), CollectionViewSource).Filter, AddressOf AccNumbering_Filter

    End Sub
    ''' <summary>
    ''' Automatic document numbering clears the manual and central modes. The picker selection is
    ''' cleared only when HasChanges is true, so a Checked event raised before any edit keeps the
    ''' current picker value.
    ''' </summary>
    Private Sub chkUseDocNbr_Checked(sender As Object, e As RoutedEventArgs) Handles chkUseDocNbr.Checked
        If (Me.DocParam IsNot Nothing) Then
            Me.DocParam.UseDocNbr = True
            Me.DocParam.DocNbrManual = False
            Me.DocParam.DocNbrCentral = False
            If (Me.DocParam.HasChanges) Then
                iscDocNbr.SelectedItem = Nothing
            End If
        End If
    End Sub

    Private Sub chkDocNbrManual_Checked(sender As Object, e As RoutedEventArgs) Handles chkDocNbrManual.Checked

        If (Me.DocParam IsNot Nothing) Then
            Me.DocParam.DocNbrManual = True
            Me.DocParam.UseDocNbr = False
            Me.DocParam.DocNbrCentral = False
            If (Me.DocParam.HasChanges) Then
                iscDocNbr.SelectedItem = Nothing
            End If
        End If
    End Sub

    ''' <summary>
    ''' Central mode switches the flags only and leaves the picker selection as it is.
    ''' </summary>
    Private Sub chkDocCentral_Checked(sender As Object, e As RoutedEventArgs) Handles chkDocCentral.Checked
        If (Me.DocParam IsNot Nothing) Then
            Me.DocParam.DocNbrCentral = True
            Me.DocParam.DocNbrManual = False
            Me.DocParam.UseDocNbr = False
        End If
    End Sub

    ''' <summary>
    ''' Invoice numbering uses the same three modes and the same selection rule as the document
    ''' group.
    ''' </summary>
    Private Sub chkUseInvNbr_Checked(sender As Object, e As RoutedEventArgs) Handles chkUseInvNbr.Checked
        If (Me.DocParam IsNot Nothing) Then
            Me.DocParam.UseInvNbr = True
            Me.DocParam.InvNbrManual = False
            Me.DocParam.InvNbrCentral = False
            If (Me.DocParam.HasChanges) Then
                iscInvNbr.SelectedItem = Nothing
            End If
        End If
    End Sub

    Private Sub chkInvNbrManual_Checked(sender As Object, e As RoutedEventArgs) Handles chkInvNbrManual.Checked

        If (Me.DocParam IsNot Nothing) Then
            Me.DocParam.InvNbrManual = True
            Me.DocParam.UseInvNbr = False
            Me.DocParam.InvNbrCentral = False
            If (Me.DocParam.HasChanges) Then
                iscInvNbr.SelectedItem = Nothing
            End If
        End If
    End Sub

    Private Sub chkInvCentral_Checked(sender As Object, e As RoutedEventArgs) Handles chkInvCentral.Checked
        If (Me.DocParam IsNot Nothing) Then
            Me.DocParam.InvNbrCentral = True
            Me.DocParam.InvNbrManual = False
            Me.DocParam.UseInvNbr = False
        End If
    End Sub

    ''' <summary>
    ''' The account group has only two modes, automatic and central, and no manual option.
    ''' </summary>
    Private Sub chkUseAccNbr_Checked(sender As Object, e As RoutedEventArgs) Handles chkUseAccNbr.Checked
        If (Me.DocParam IsNot Nothing) Then
            Me.DocParam.UseAccNbr = True
            Me.DocParam.AccNbrCentral = False
            If (Me.DocParam.HasChanges) Then
                iscAccNbr.SelectedItem = Nothing
            End If
        End If
    End Sub

    ''' <summary>
    ''' Central account numbering switches the flags only and leaves the picker selection as it is.
    ''' </summary>
    Private Sub chkAccNbrCentral_Checked(sender As Object, e As RoutedEventArgs) Handles chkAccNbrCentral.Checked
        If (Me.DocParam IsNot Nothing) Then
            Me.DocParam.AccNbrCentral = True
            Me.DocParam.UseAccNbr = False
        End If
    End Sub

    ''' <summary>
    ''' Only flags that are True are pushed to their checkboxes. Each IsChecked change raises the
    ''' matching Checked handler above, which writes the same flags back. Resetting the CanChange
    ''' fields makes the first edit of a start number ask again for the new record.
    ''' </summary>
    Private Sub BaseDetailsControl_DataContextChanged(sender As Object, e As System.Windows.DependencyPropertyChangedEventArgs) Handles Me.DataContextChanged

        If (Me.DocParam IsNot Nothing) Then
            If (Me.DocParam.UseDocNbr) Then
                chkUseDocNbr.IsChecked = True
            End If
            If (Me.DocParam.DocNbrManual) Then
                chkDocNbrManual.IsChecked = True
            End If
            If (Me.DocParam.UseInvNbr) Then
                chkUseInvNbr.IsChecked = True
            End If
            If (Me.DocParam.InvNbrManual) Then
                chkInvNbrManual.IsChecked = True
            End If

            If (Me.DocParam.DocNbrCentral) Then
                chkDocCentral.IsChecked = True
            End If

            If (Me.DocParam.InvNbrCentral) Then
                chkInvCentral.IsChecked = True
            End If

            If (Me.DocParam.UseAccNbr) Then
                chkUseAccNbr.IsChecked = True
            End If

            If (Me.DocParam.AccNbrCentral) Then
                chkAccNbrCentral.IsChecked = True
            End If

            DocNbrCanChange = False
            InvNbrCanChange = False
            AccNbrCanChange = False
        End If

    End Sub


    ''' <summary>
    ''' Set to True once the user confirmed resetting the document start number. It is cleared by a
    ''' save or by a new DataContext.
    ''' </summary>
    Private DocNbrCanChange As Boolean = False
    Private Sub txtDocNbrStart_KeyDown(sender As Object, e As KeyEventArgs) Handles txtDocNbrStart.PreviewKeyDown
        ' With no DocParam, the null-conditional yields Nothing, the comparison yields Nothing,
        ' and If treats that as False. The warning therefore appears only when automatic document
        ' numbering is on.
        If (Me.DocParam?.UseDocNbr <> False) Then
            If (Not Me.DocNbrCanChange AndAlso Me.DocParam?.UseDocNbr IsNot Nothing) Then
                ' Navigation keys pass without a prompt so the user can move through the box.
                ' Because this handler is PreviewKeyDown, any other key, for example the digit 5,
                ' triggers the warning before the TextBox receives it.
                If (Not IsNavigationKey(e.Key)) Then
                    If (MessageBox.Show("Achtung die Aktuelle Dok-Nbr wird auf den neuen Anfangswert zurückgesetzt!",
                               InvoiceStrings.DocParamWindowTitle,
                               MessageBoxButton.OKCancel,
                               MessageBoxImage.Warning) = MessageBoxResult.Cancel) Then
                        ' Cancel marks the key as handled, so the start value stays unchanged and
                        ' the next key asks again. OK lets this key through, along with all later
                        ' keys until the permission is reset.
                        e.Handled = True
                        Me.DocNbrCanChange = False
                        Exit Sub
                    Else
                        Me.DocNbrCanChange = True
                    End If
                End If
            End If
        End If
    End Sub

    Private InvNbrCanChange As Boolean = False
    ''' <summary>
    ''' Mirrors the document start-number guard for the invoice start number, using InvNbrCanChange
    ''' and UseInvNbr.
    ''' </summary>
    Private Sub txtInvNbrStart_KeyEventArgs(sender As Object, e As KeyEventArgs) Handles txtInvNbrStart.PreviewKeyDown
        If (Me.DocParam?.UseInvNbr <> False) Then
            If (Not Me.InvNbrCanChange AndAlso Me.DocParam?.UseInvNbr IsNot Nothing) Then
                If (Not IsNavigationKey(e.Key)) Then
                    If (MessageBox.Show("Achtung die Aktuelle Rechnungs Nbr wird auf den neuen Anfangswert zurückgesetzt!",
                               InvoiceStrings.DocParamWindowTitle,
                               MessageBoxButton.OKCancel,
                               MessageBoxImage.Warning) = MessageBoxResult.Cancel) Then
                        e.Handled = True
                        Me.InvNbrCanChange = False
                        Exit Sub
                    Else
                        Me.InvNbrCanChange = True
                    End If
                End If
            End If
        End If

    End Sub

    Private AccNbrCanChange As Boolean = False
    ''' <summary>
    ''' Mirrors the document start-number guard for the account start number, using AccNbrCanChange
    ''' and UseAccNbr.
    ''' </summary>
    Private Sub txtAccNbrStart_KeyEventArgs(sender As Object, e As KeyEventArgs) Handles txtAccNbrStart.PreviewKeyDown
        If (Me.DocParam?.UseAccNbr <> False) Then
            If (Not Me.AccNbrCanChange AndAlso Me.DocParam?.UseAccNbr IsNot Nothing) Then
                If (Not IsNavigationKey(e.Key)) Then
                    If (MessageBox.Show("Achtung die Aktuelle Rechnungs Nbr wird auf den neuen Anfangswert zurückgesetzt!",
                               InvoiceStrings.DocParamWindowTitle,
                               MessageBoxButton.OKCancel,
                               MessageBoxImage.Warning) = MessageBoxResult.Cancel) Then
                        e.Handled = True
                        Me.AccNbrCanChange = False
                        Exit Sub
                    Else
                        Me.AccNbrCanChange = True
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' After a save, the next edit of any start number must be confirmed again.
    ''' </summary>
    Private Sub _docParam_AfterSaving(sender As Object, e As SavingEventArgs) Handles _docParam.AfterSaving
        Me.DocNbrCanChange = False
        Me.InvNbrCanChange = False
        Me.AccNbrCanChange = False
    End Sub

    ''' <summary>
    ''' Caret and focus keys, Enter, Shift and Caps Lock count as navigation. Delete and Back are
    ''' not listed, so they prompt like any other editing key.
    ''' </summary>
    Private Function IsNavigationKey(ByVal keyCode As Key) As Boolean
        If (keyCode = Key.Tab OrElse
            keyCode = Key.Left OrElse keyCode = Key.Right OrElse
            keyCode = Key.Up OrElse keyCode = Key.Down OrElse
            keyCode = Key.Home OrElse keyCode = Key.End OrElse
            keyCode = Key.Enter OrElse
            keyCode = Key.LeftShift OrElse keyCode = Key.RightShift OrElse keyCode = Key.CapsLock) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Attaches DocNumbering_Filter to the document view when the picker's browser opens, in
    ''' addition to the attachment made during initialization.
    ''' </summary>
    Private Sub iscDocNbr_BrowserOpening(sender As Object, e As RoutedEventArgs) Handles iscDocNbr.BrowserOpening
        AddHandler CType(Me.Resources("FilteredDocNumberings"), CollectionViewSource).Filter, AddressOf DocNumbering_Filter
    End Sub

    ''' <summary>
    ''' Attaches InvNumbering_Filter to the invoice view when its picker's browser opens.
    ''' </summary>
    Private Sub iscInvNbr_BrowserOpening(sender As Object, e As RoutedEventArgs) Handles iscInvNbr.BrowserOpening
        AddHandler CType(Me.Resources("FilteredInvNumberings"), CollectionViewSource).Filter, AddressOf InvNumbering_Filter
    End Sub

    ''' <summary>
    ''' Attaches AccNumbering_Filter to the account view when its picker's browser opens.
    ''' </summary>
    Private Sub iscAccNbr_BrowserOpening(sender As Object, e As RoutedEventArgs) Handles iscAccNbr.BrowserOpening
        AddHandler CType(Me.Resources("FilteredAccNumberings"), CollectionViewSource).Filter, AddressOf AccNumbering_Filter
    End Sub

    ''' <summary>
    ''' Accepts only DocInvNumbering items whose DocOrInv is DocNbr. Items of any other type, or
    ''' null items, are rejected, so the document picker lists document numberings only.
    ''' </summary>
    Private Sub DocNumbering_Filter(sender As Object, e As FilterEventArgs)
        Dim docNumbering As DocInvNumbering = TryCast(e.Item, DocInvNumbering)
        If (docNumbering IsNot Nothing) Then
            e.Accepted = docNumbering.DocOrInv = DocOrInvNbr.DocNbr
        Else
            e.Accepted = False
        End If
    End Sub

    ''' <summary>
    ''' Same rule as the document filter, keeping only items whose DocOrInv is InvNbr.
    ''' </summary>
    Private Sub InvNumbering_Filter(sender As Object, e As FilterEventArgs)
        Dim docNumbering As DocInvNumbering = TryCast(e.Item, DocInvNumbering)
        If (docNumbering IsNot Nothing) Then
            e.Accepted = docNumbering.DocOrInv = DocOrInvNbr.InvNbr
        Else
            e.Accepted = False
        End If
    End Sub

    ''' <summary>
    ''' Same rule as the document filter, keeping only items whose DocOrInv is AccNbr.
    ''' </summary>
    Private Sub AccNumbering_Filter(sender As Object, e As FilterEventArgs)
        Dim docNumbering As DocInvNumbering = TryCast(e.Item, DocInvNumbering)
        If (docNumbering IsNot Nothing) Then
            e.Accepted = docNumbering.DocOrInv = DocOrInvNbr.AccNbr
        Else
            e.Accepted = False
        End If
    End Sub


End Class
