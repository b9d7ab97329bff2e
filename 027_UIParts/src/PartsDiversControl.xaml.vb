''' <summary>
''' Holds only the free description box; there is no code-behind logic.
''' </summary>
Public Class PartsDiversControl
    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        '' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

    End Sub

End Class
