Imports System.Windows
Imports Ixtelix.Windows.Controls

''' <summary>
''' Interaction logic for ShortDispoMainControl.xaml
''' </summary>
Partial Public Class ShortDispoMainControl
    Inherits MainControl

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Each time the control becomes current, focus the first name line. The caret goes after
    ''' existing text, so typing appends.
    ''' </summary>
    Private Sub ShortDispoMainControl_CurrentChanged(sender As Object, e As RoutedEventArgs) Handles MyBase.CurrentChanged

        ctrlShortDispoDet.txtName1.Focus()
        ctrlShortDispoDet.txtName1.SelectionStart = ctrlShortDispoDet.txtName1.Text.Length

    End Sub
End Class
