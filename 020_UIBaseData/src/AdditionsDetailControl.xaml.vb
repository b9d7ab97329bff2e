' Updates a character counter label as the user types into the note text box of this WPF user
' control.
Option Strict On
Option Explicit On

Imports System.Windows
Imports System.Windows.Controls
Imports Api.Common

Public Class AdditionsDetailControl
    Inherits UserControl

    Public Sub New()
        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()
    End Sub

    Private Sub TextBox_TextChanged(sender As Object, e As TextChangedEventArgs)
        ' Shows the current length against the limit, so 12 characters with MaxLength 200 gives
        ' "(12/200)"; MaxLength 0, meaning no limit in WPF, shows "(12/0)".
        LbMaxLengthNote.Content = $"({txtNote.Text.Length}/{txtNote.MaxLength})"
    End Sub
End Class
