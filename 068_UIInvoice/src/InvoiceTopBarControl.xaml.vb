Imports System.ComponentModel
Imports System.Text.RegularExpressions
Imports System.Windows
Imports System.Windows.Input


''' <summary>
''' Interaction logic for InvoiceTopBarControl.xaml
''' </summary>
Partial Public Class InvoiceTopBarControl

    Private Sub InvoiceTopBarControl_DataContextChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles Me.DataContextChanged

        ' Skipped in the designer, where taking focus has no use.
        If DesignerProperties.GetIsInDesignMode(Me) = False Then
            Me.txtDocsNr.Focus()
        End If

    End Sub

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Input with any character outside 0-9 is marked handled and never reaches the box.
    ''' </summary>
    Private Sub NumberValidationTextBox(sender As Object, e As TextCompositionEventArgs)
        Dim nonDigit As Regex = New Regex("[^0-9]")
        e.Handled = nonDigit.IsMatch(e.Text)
    End Sub

End Class
