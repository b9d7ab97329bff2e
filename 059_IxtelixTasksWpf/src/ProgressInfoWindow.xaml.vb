Imports System.ComponentModel
Imports System.Windows

''' <summary>
''' Fortschrittsfenster einer langen Aufgabe (DataContext: ViewModelBaseWithProgress). Es lässt
''' sich erst schliessen, wenn die Aufgabe AllowAndClose aufruft.
''' </summary>
Partial Public Class ProgressInfoWindow

    Private _allowClose As Boolean

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Property CancelBtnStyle As Style
        Get
            Return ctrlProgress.CancelBtnStyle
        End Get
        Set(value As Style)
            ctrlProgress.CancelBtnStyle = value
        End Set
    End Property

    ''' <summary>
    ''' Gibt das Schliessen frei und schliesst das Fenster.
    ''' </summary>
    Public Sub AllowAndClose()
        _allowClose = True
        Close()
    End Sub

    Private Sub ProgressInfoWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        If Not _allowClose Then e.Cancel = True
    End Sub

End Class
