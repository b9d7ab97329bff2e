' Lets the user expand a text module in either of two footer rich text boxes with Ctrl+T. Both
' handlers pass the current selection to the details view model of the invoice held in the
' DataContext. When that returns non-blank RTF, it replaces the box's whole content.
Imports System
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Controls
Imports System.Windows.Threading
Imports Ixtelix.Windows.Controls
Imports Ixtelix.Windows.Tools
Imports Ixtelix.Data
Imports Api.Invoice
Imports Ixtelix.Windows
Imports Ixtelix.Data.Windows

Public Class FooterControl
    Inherits UserControl

    Public Sub New()
        InitializeComponent()
    End Sub

#Region "Properties"
    ''' <summary>
    ''' get current <see cref="InvoiceViewModel"/> which is set as DataContext
    ''' </summary>
    Public ReadOnly Property InvoiceViewModel() As InvoiceViewModel
        Get
            Return TryCast(Me.DataContext, InvoiceViewModel)
        End Get
    End Property
#End Region

#Region "Text Modules"
    Private Sub FooterText1_PreviewKeyDown(sender As Object, e As KeyEventArgs)
        ' Modifiers must equal Control exactly, so Ctrl+Shift+T is ignored, and with no view model
        ' the key passes through untouched.
        If InvoiceViewModel IsNot Nothing AndAlso Keyboard.Modifiers = ModifierKeys.Control AndAlso e.Key = Key.T Then

            Dim txt = FooterText1.Selection.Text
            Dim newRtfText = InvoiceViewModel.InvoiceDetailsViewModel.GetTextModule(txt)
            ' A null or blank result keeps the existing text and selection.
            If Not String.IsNullOrWhiteSpace(newRtfText) Then
                FooterText1.RtfText = newRtfText
                FooterText1.SelectAll()
            End If

            ' The key is marked handled even when no module was found, so Ctrl+T never reaches the
            ' box itself.
            e.Handled = True
        End If
    End Sub

    Private Sub FooterText2_PreviewKeyDown(sender As Object, e As KeyEventArgs)
        If InvoiceViewModel IsNot Nothing AndAlso Keyboard.Modifiers = ModifierKeys.Control AndAlso e.Key = Key.T Then

            Dim txt = FooterText2.Selection.Text
            Dim newRtfText = InvoiceViewModel.InvoiceDetailsViewModel.GetTextModule(txt)
            If Not String.IsNullOrWhiteSpace(newRtfText) Then
                FooterText2.RtfText = newRtfText
                FooterText2.SelectAll()
            End If

            e.Handled = True
        End If
    End Sub
#End Region

End Class
