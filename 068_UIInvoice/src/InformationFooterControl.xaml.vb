' Footer panel for document notes and the responsible employee. Ctrl+T in the notes box replaces
' its content with the text module matching the selected text. Choosing an employee writes that
' employee's short sign into the selected document's OurRef.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports Ixtelix.Windows.Controls
Imports System.Windows.Input

Public Class InformationFooterControl
    Inherits UserControl

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' get current <see cref="InvoiceViewModel"/> which is set as DataContext
    ''' </summary>
    Public ReadOnly Property InvoiceViewModel() As InvoiceViewModel
        Get
            ' CType returns Nothing for a null DataContext but throws if it holds another type.
            Return CType(Me.DataContext, InvoiceViewModel)
        End Get
    End Property

#Region "Text Modules"
    Private Sub BindableRichTextBox_PreviewKeyDown(sender As Object, e As KeyEventArgs)
        If InvoiceViewModel IsNot Nothing AndAlso Keyboard.Modifiers = ModifierKeys.Control AndAlso e.Key = Key.T Then
            Dim txt = richDocNotes.Selection.Text

            Dim newRtfText = InvoiceViewModel.InvoiceDetailsViewModel.GetTextModule(txt)
            If Not String.IsNullOrWhiteSpace(newRtfText) Then
                richDocNotes.RtfText = newRtfText
                richDocNotes.SelectAll()
            End If

            e.Handled = True
        End If
    End Sub
#End Region

    Private Sub iscSelEmployee_SelectedValueChanged(sender As Object, e As RoutedEventArgs) Handles iscSelEmployee.SelectedValueChanged
        ' The reference is written only when a view model, a selected document and an employee
        ' selection all exist.
        If InvoiceViewModel IsNot Nothing AndAlso InvoiceViewModel.SelDoc IsNot Nothing AndAlso iscSelEmployee.SelectedItem IsNot Nothing Then

            Dim selempl = TryCast(iscSelEmployee.SelectedItem, Api.Base.Employee)
            InvoiceViewModel.SelDoc.OurRef = selempl.EmployeeShortSign
        End If
    End Sub
End Class
