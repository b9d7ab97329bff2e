Imports System.Windows

Public Class ObjectItemsDetailsControl
    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        '' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

    End Sub

    ''' <summary>
    ''' Runs on every DataContext change, including to Nothing, so focus returns to txtObjectIDMan.
    ''' </summary>
    Private Sub ObjectItemsDetailsControl_DataContextChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles Me.DataContextChanged
        Call txtObjectIDMan.Focus()
    End Sub
End Class
