Imports System.Windows

''' <summary>
''' Zeigt den Fortschritt (ProgressInfo) eines ViewModelBaseWithProgress mit Abbrechen-Knopf
''' (CancelProcessCommand des View-Models).
''' </summary>
Partial Public Class ProgressInfoControl

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Stil des Abbrechen-Knopfs.
    ''' </summary>
    Public Property CancelBtnStyle As Style
        Get
            Return cmdCancel.Style
        End Get
        Set(value As Style)
            cmdCancel.Style = value
        End Set
    End Property

End Class
